' Holds the settings of one rendered report column as plain, independently settable values:
' identity, column kind, width, value and calc text, grouping strings, display flags, number
' format and a linked ColumnBase. Each property reads or writes one private field with no checks
' or derived values, and each getter returns by assigning to its own name. No setter depends on
' another, so they can be called in any order.
Option Strict On

Imports Evdavia.NET.ReportingTrees
Imports ValmeVex.Data
Imports DataFilter = ALXLBISDK.IInternalDataFilter

Public Class RDARenderColumn
    Private mstrColumnName As String
    Private mlngColNumber As Long
    Private mstrColGroupSuffix As String
    Private mstrColGroupData As String
    Private mstrColGroupDisplayData As String
    ''' <summary>
    ''' A new instance holds 0 here, which matches no named member of the Type enum, until ColType
    ''' is set.
    ''' </summary>
    Private mColType As Type
    Private mdblWidth As Double
    Private mobjColumnSetColumn As ColumnBase
    Private mobjNativeReportColumn As ColumnBase
    ''' <summary>
    ''' Reads and writes mobjColumnSetColumn; setting it does not touch mobjNativeReportColumn.
    ''' </summary>
    Public Property NativeColumnSetColumn As ColumnBase
        Get
            NativeColumnSetColumn = mobjColumnSetColumn
        End Get
        Set(value As ColumnBase)
            mobjColumnSetColumn = value
        End Set
    End Property
    Public Property ColumnName As String
        Get
            ColumnName = mstrColumnName
        End Get
        Set(value As String)
            mstrColumnName = value
        End Set
    End Property
    Public Property ColumnNumber As Long
        Get
            ColumnNumber = mlngColNumber
        End Get
        Set(value As Long)
            mlngColNumber = value
        End Set
    End Property
    ''' <summary>
    ''' Members without an explicit value count on from the one before, so Spacer is 5, Custom 6 and
    ''' StaticValue 7, and no member has the value 2.
    ''' </summary>
    Public Enum Type
        Dimension = 1
        Measure = 3
        Calc = 4
        Spacer
        Custom
        StaticValue
    End Enum
    ''' <summary>
    ''' Inside this class, Type resolves to the nested enum rather than System.Type, so ColType
    ''' takes the enum values above.
    ''' </summary>
    Public Property ColType As Type
        Get
            ColType = mColType
        End Get
        Set(value As Type)
            mColType = value
        End Set
    End Property
    Public Property Width As Double
        Get
            Width = mdblWidth
        End Get
        Set(value As Double)
            mdblWidth = value
        End Set
    End Property
    Private mstrValue As String
    Public Property Value As String
        Get
            Value = mstrValue
        End Get
        Set(value As String)
            mstrValue = value
        End Set
    End Property
    Private mstrValueCalc As String
    Public Property ValueCalc As String
        Get
            ValueCalc = mstrValueCalc
        End Get
        Set(value As String)
            mstrValueCalc = value
        End Set
    End Property
    Private mblnSubtotalled As Boolean
    Public Property Subtotalled As Boolean
        Get
            Subtotalled = mblnSubtotalled
        End Get
        Set(value As Boolean)
            mblnSubtotalled = value
        End Set
    End Property
    Private mblnHiddenColumn As Boolean
    Public Property Hidden As Boolean
        Get
            Hidden = mblnHiddenColumn
        End Get
        Set(value As Boolean)
            mblnHiddenColumn = value
        End Set
    End Property
    Private mblnZeroWidthColumn As Boolean
    ''' <summary>
    ''' Stored apart from Width and Hidden, so setting it does not change Width to 0 and setting
    ''' Width to 0 does not set it.
    ''' </summary>
    Public Property ZeroWidth As Boolean
        Get
            ZeroWidth = mblnZeroWidthColumn
        End Get
        Set(value As Boolean)
            mblnZeroWidthColumn = value
        End Set
    End Property
    ''' <summary>
    ''' This and the other group strings stay Nothing until assigned.
    ''' </summary>
    Public Property GroupSuffix() As String
        Get
            GroupSuffix = mstrColGroupSuffix
        End Get
        Set(ByVal Value As String)
            mstrColGroupSuffix = Value
        End Set
    End Property

    Public Property GroupData() As String
        Get
            GroupData = mstrColGroupData
        End Get
        Set(ByVal Value As String)
            mstrColGroupData = Value
        End Set
    End Property
    Public Property GroupDisplayData() As String
        Get
            GroupDisplayData = mstrColGroupDisplayData
        End Get
        Set(ByVal Value As String)
            mstrColGroupDisplayData = Value
        End Set
    End Property
    Private mstrCustomNumberFormat As String
    Public Property CustomNumberFormat() As String
        Get
            CustomNumberFormat = mstrCustomNumberFormat
        End Get
        Set(ByVal Value As String)
            mstrCustomNumberFormat = Value
        End Set
    End Property
End Class
