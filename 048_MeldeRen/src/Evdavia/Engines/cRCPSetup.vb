' Holds the rows shown in a setup grid: cRCPSetup keeps an observable list of cRCPSetupRowData and
' fills it once, on the first InitEngine call, with five fixed rows. Each row carries an Id, a
' label, a Type of "Std" or "Calc", sign, format, variance and visibility settings. For calculated
' rows it also carries a Calculations text whose numbers match earlier rows' Ids. Rows are added
' in Id order, which is also their order in the list.
Imports System.ComponentModel
Imports System.Collections.ObjectModel
Imports Evdavia.XLBI

Namespace Evdavia.Engines

Public Class cRCPSetup
    Implements INotifyPropertyChanged

    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private gOCGridData As New System.Collections.ObjectModel.ObservableCollection(Of cRCPSetupRowData)
    Private gBlnInitStarted As Boolean

    ''' <summary>
    ''' The setter swaps the list without raising PropertyChanged, so a bound grid keeps showing the
    ''' old list until it reads GridData again.
    ''' </summary>
    Public Property GridData As ObservableCollection(Of cRCPSetupRowData)
        Get
            Return gOCGridData
        End Get
        Set(value As ObservableCollection(Of cRCPSetupRowData))
            gOCGridData = value
        End Set
    End Property

    ''' <summary>
    ''' The flag is set before LoadData runs, so a second call, including one made during loading,
    ''' adds no duplicate rows; nothing in the class resets it.
    ''' </summary>
    Public Sub InitEngine()
        If Not gBlnInitStarted Then
            gBlnInitStarted = True
            LoadData()
        End If
    End Sub


    '*******************************************************************************************
    'Procedure:     LoadData       
    'Description:   Set up data to be used for grid, dropdown etc. 
    '*******************************************************************************************

    Private Sub LoadData()
        ' Row 4 "GP" holds "1 - 2", the Ids of Revenue and COS, and row 5 "GP%" holds "4 / 1", the
        ' Ids of GP and Revenue, with Percentage format. Only the Std rows have empty Format and
        ' Calculations, and only Overheads has Show set to False.
        AddRow(1, "Revenue", "Std", False, "", "", True, True)
        AddRow(2, "COS", "Std", True, "", "", True, True)
        AddRow(3, "Overheads", "Std", True, "", "", True, False)
        AddRow(4, "GP", "Calc", False, "Numeric", "1 - 2", True, True)
        AddRow(5, "GP%", "Calc", False, "Percentage", "4 / 1", True, True)
    End Sub

    '*******************************************************************************************
    'Procedure:     AddRow       
    'Description:   Adds row to gridview
    '*******************************************************************************************

    Private Sub AddRow(Id As Integer, Description As String, Type As String, ChangeSign As Boolean, Format As String, Calculations As String, ChangeVariance As Boolean, Show As Boolean)
        ' Arguments go in the same order the cRCPSetupRowData constructor takes them; swapping two
        ' Boolean or two String arguments still compiles but fills the wrong properties.
        gOCGridData.Add(New cRCPSetupRowData(Id, Description, Type, ChangeSign, Format, Calculations, ChangeVariance, Show))
    End Sub

End Class

''' <summary>
''' Plain holder for one grid row. Its properties store values as given, with no checks and no
''' change notification, so a view bound to a row does not see changes later made in code.
''' </summary>
Public Class cRCPSetupRowData

    ''' <summary>
    ''' Backing fields for the properties below; each property only reads or writes its own field.
    ''' </summary>
    Private gIntId As Integer
    Private gStrDescription As String
    Private gStrType As String
    Private gBoolChangeSign As Boolean
    Private gStrFormat As String
    Private gStrCalculations As String
    Private gBoolChangeVariance As Boolean
    Private gBoolShow As Boolean


    Public Property Id As Integer
        Get
            Return gIntId
        End Get
        Set(value As Integer)
            gIntId = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      Description     
    '*******************************************************************************************
    Public Property Description As String
        Get
            Return gStrDescription
        End Get
        Set(value As String)
            gStrDescription = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      Type     
    '*******************************************************************************************
    Public Property Type As String
        Get
            Return gStrType
        End Get
        Set(value As String)
            gStrType = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      ChangeSign     
    '*******************************************************************************************
    Public Property ChangeSign As Boolean
        Get
            Return gBoolChangeSign
        End Get
        Set(value As Boolean)
            gBoolChangeSign = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      Format     
    '*******************************************************************************************
    Public Property Format As String
        Get
            Return gStrFormat
        End Get
        Set(value As String)
            gStrFormat = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      Calculations     
    '*******************************************************************************************
    Public Property Calculations As String
        Get
            Return gStrCalculations
        End Get
        Set(value As String)
            gStrCalculations = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      ChangeVariance     
    '*******************************************************************************************
    Public Property ChangeVariance As Boolean
        Get
            Return gBoolChangeVariance
        End Get
        Set(value As Boolean)
            gBoolChangeVariance = value
        End Set
    End Property

    '*******************************************************************************************
    'Property:      Show     
    '*******************************************************************************************
    Public Property Show As Boolean
        Get
            Return gBoolShow
        End Get
        Set(value As Boolean)
            gBoolShow = value
        End Set
    End Property

    ''' <summary>
    ''' The parameters share the properties' names, so the Me prefix is what makes each line assign
    ''' the property instead of the parameter to itself.
    ''' </summary>
    Sub New(Id As Integer, Description As String, Type As String, ChangeSign As Boolean, Format As String, Calculations As String, ChangeVariance As Boolean, Show As Boolean)
        Me.Id = Id
        Me.Description = Description
        Me.Type = Type
        Me.ChangeSign = ChangeSign
        Me.Format = Format
        Me.Calculations = Calculations
        Me.ChangeVariance = ChangeVariance
        Me.Show = Show
    End Sub
End Class

End Namespace
