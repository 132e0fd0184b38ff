' Holds the settings for one report column to be rendered: its kind, position, width, visibility,
' grouping, number format, static and calculated values, and a linked column object. Every
' property is a plain get/set over a private field, with no validation, defaults or links between
' properties, so callers must keep related values consistent themselves.
Imports ValmeVex.Data.DisplayBold
Imports Sage.CRE.HelperExtensions

Public Class RenderColumn
    ''' <summary>
    ''' Numbering starts at 1, so a RenderColumn whose ColType was never set holds 0, which matches
    ''' no member here; a Select Case over Type sends such a column to Case Else.
    ''' </summary>
    Public Enum Type
        RawText = 1     'Txt
        RawTextXREF = 2 'Txtx
        RawNumber = 3   'Num
        Calc = 4        'Calc
        Spacer = 5      'Spacers
        Custom = 6      'Custom columns
        StaticValue = 7 'Static value in each report cell
    End Enum

    ''' <summary>
    ''' Until assigned, the string fields are Nothing, the numeric fields 0 and the flags False.
    ''' </summary>
    Private mstrNamedRangeName As String
    Private mlngColNumber As Long
    Private mstrColGroupSuffix As String
    Private mstrColGroupData As String
    Private mColType As Type
    Private mdblWidth As Double
    Private mobjColumnSetColumn As ColumnBase
    Private mobjNativeReportColumn As ColumnBase
    Private mblnSubtotalled As Boolean
    Private mblnHiddenColumn As Boolean
    Private mblnZeroWidthColumn As Boolean
    Private mstrCustomNumberFormat As String
    Private mstrValueCalc As String          'BIW-2999
    Private mstrValue As String          'BIW-2999
    ''' <summary>
    ''' Reads and writes mobjColumnSetColumn, holding whatever ColumnBase the caller assigns,
    ''' including Nothing.
    ''' </summary>
    Public Property NativeColumnSetColumn() As ColumnBase
        Get
            Return mobjColumnSetColumn
        End Get
        Set(value As ColumnBase)
            mobjColumnSetColumn = value
        End Set
    End Property

    Public Property NamedRangeName() As String
        Get
            Return mstrNamedRangeName
        End Get
        Set(value As String)
            mstrNamedRangeName = value
        End Set
    End Property
    ''' <summary>
    ''' Accepts any Long, with no check for zero or negative column numbers.
    ''' </summary>
    Public Property ColumnNumber() As Long
        Get
            Return mlngColNumber
        End Get
        Set(value As Long)
            mlngColNumber = value
        End Set
    End Property

    Public Property ColType() As Type
        Get
            Return mColType
        End Get
        Set(value As Type)
            mColType = value
        End Set
    End Property

    ''' <summary>
    ''' Width is not tied to ZeroWidth or Hidden, so a column can be flagged ZeroWidth while Width
    ''' stays nonzero.
    ''' </summary>
    Public Property Width() As Double
        Get
            Return mdblWidth
        End Get
        Set(value As Double)
            mdblWidth = value
        End Set
    End Property
    ''' <summary>
    ''' VB names are case-insensitive, so in this setter the parameter value hides the property
    ''' Value, and the assignment stores the argument rather than calling the property again.
    ''' </summary>
    Public Property Value() As String
        Get
            Return mstrValue
        End Get
        Set(value As String)
            mstrValue = value
        End Set
    End Property
    'BID-781
    Public Property ValueCalc() As String
        Get
            Return mstrValueCalc
        End Get
        Set(value As String)
            mstrValueCalc = value
        End Set
    End Property
    Public Property Subtotalled() As Boolean
        Get
            Return mblnSubtotalled
        End Get
        Set(ByVal value As Boolean)
            mblnSubtotalled = value
        End Set
    End Property
    Public Property Hidden() As Boolean
        Get
            Return mblnHiddenColumn
        End Get
        Set(ByVal value As Boolean)
            mblnHiddenColumn = value
        End Set
    End Property

    'BID-944
    Public Property ZeroWidth() As Boolean
        Get
            Return mblnZeroWidthColumn
        End Get
        Set(ByVal value As Boolean)
            mblnZeroWidthColumn = value
        End Set
    End Property
    Public Property GroupSuffix() As String
        Get
            Return mstrColGroupSuffix
        End Get
        Set(value As String)
            mstrColGroupSuffix = value
        End Set
    End Property
    Public Property GroupData() As String
        Get
            Return mstrColGroupData
        End Get
        Set(value As String)
            mstrColGroupData = value
        End Set
    End Property

    'BID-2438
    Public Property CustomNumberFormat() As String
        Get
            Return mstrCustomNumberFormat
        End Get
        Set(value As String)
            mstrCustomNumberFormat = value
        End Set
    End Property

End Class
