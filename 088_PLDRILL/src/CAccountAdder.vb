' Collects the settings for adding accounts to an Excel workbook and passes itself to a wizard
' form. The constructor sets defaults that point the source at column A of the Lookup sheet. Run
' then derives the target sheet and two target rows from the active sheet and the current
' selection, and opens frmWizardAddAcc with the workbook and this object as its parent. The public
' properties are the state the form receives through that parent reference, so Run fills them
' before showing the form.
Option Strict Off
Option Explicit On
Imports Microsoft.Office.Interop
Imports VB = Microsoft.VisualBasic

<System.Runtime.InteropServices.ProgId("CAccountAdder_NET.CAccountAdder")> _
Public Class CAccountAdder


    Private mstrSourceAccSheet As String
    Private mstrTargetAccSheet As String
    Private mstrSourceAccRange As String
    Private mstrTargetAccRange As String
    Private mstrSourceAccRangeFriendly As String
    Private mstrTargetAccRangeFriendly As String
    Private AddAcounts As Object
    ''' <summary>
    ''' Holds the account type as text. AccountType converts it with CStr on set and CInt on get, so
    ''' after the constructor runs it always holds a whole-number string.
    ''' </summary>
    Private mlngAccountType As String
    Private mblnClearColur As Boolean
    ''' <summary>
    ''' The paste row is the selected row and the copy row is a neighbouring row. The plain fields
    ''' take the value GetRowRangeName returns, and the Friendly fields hold the row number as text
    ''' for display.
    ''' </summary>
    Private mstrTargetRowCopy As String
    Private mstrTargetRowPaste As String
    Private mstrTargetRowCopyFriendly As String
    Private mstrTargetRowPasteFriendly As String


    Public Property SourceAccSheet() As String
        Get
            SourceAccSheet = mstrSourceAccSheet
        End Get
        Set(ByVal Value As String)
            mstrSourceAccSheet = Value
        End Set
    End Property
    Public Property TargetAccSheet() As String
        Get
            TargetAccSheet = mstrTargetAccSheet
        End Get
        Set(ByVal Value As String)
            mstrTargetAccSheet = Value
        End Set
    End Property
    Public Property SourceAccRange() As String
        Get
            SourceAccRange = mstrSourceAccRange
        End Get
        Set(ByVal Value As String)
            mstrSourceAccRange = Value
        End Set
    End Property
    Public Property TargetAccRange() As String
        Get
            TargetAccRange = mstrTargetAccRange
        End Get
        Set(ByVal Value As String)
            mstrTargetAccRange = Value
        End Set
    End Property
    Public Property SourceAccRangeFriendly() As String
        Get
            SourceAccRangeFriendly = mstrSourceAccRangeFriendly
        End Get
        Set(ByVal Value As String)
            mstrSourceAccRangeFriendly = Value
        End Set
    End Property
    Public Property TargetAccRangeFriendly() As String
        Get
            TargetAccRangeFriendly = mstrTargetAccRangeFriendly
        End Get
        Set(ByVal Value As String)
            mstrTargetAccRangeFriendly = Value
        End Set
    End Property
    Public Property AccountType() As Integer
        Get
            AccountType = CInt(mlngAccountType)
        End Get
        Set(ByVal Value As Integer)
            mlngAccountType = CStr(Value)
        End Set
    End Property
    Public Property TargetRowCopy() As String
        Get
            TargetRowCopy = mstrTargetRowCopy
        End Get
        Set(ByVal Value As String)
            mstrTargetRowCopy = Value
        End Set
    End Property
    Public Property TargetRowPaste() As String
        Get
            TargetRowPaste = mstrTargetRowPaste
        End Get
        Set(ByVal Value As String)
            mstrTargetRowPaste = Value
        End Set
    End Property
    Public Property TargetRowCopyFriendly() As String
        Get
            TargetRowCopyFriendly = mstrTargetRowCopyFriendly
        End Get
        Set(ByVal Value As String)
            mstrTargetRowCopyFriendly = Value
        End Set
    End Property
    Public Property TargetRowPasteFriendly() As String
        Get
            TargetRowPasteFriendly = mstrTargetRowPasteFriendly
        End Get
        Set(ByVal Value As String)
            mstrTargetRowPasteFriendly = Value
        End Set
    End Property
    Public Property ClearColur() As Boolean
        Get
            ClearColur = mblnClearColur
        End Get
        Set(ByVal Value As Boolean)
            mblnClearColur = Value
        End Set
    End Property

    Public Sub Run(ByRef objBook As Excel.Workbook)
        ' The active sheet becomes the target unless it is the Lookup sheet, which the constructor
        ' makes the source. In that case the target sheet is left empty.
        TargetAccSheet = objBook.ActiveSheet.Name
        If TargetAccSheet = "Lookup" Then
            TargetAccSheet = ""
        End If

        Dim oRange As Excel.Range
        Dim objForm As frmWizardAddAcc

        ' When the selection spans several rows, Range.Row gives only its first row, so the target
        ' rows are computed from that row.
        oRange = objBook.Application.Selection
        If Not oRange Is Nothing Then
            Dim iSelectedRow As Integer = oRange.Row

            TargetRowPaste = iSelectedRow.GetRowRangeName()
            TargetRowPasteFriendly = CStr(iSelectedRow)

            ' The copy row is the row above the selection. When the selection starts on row 1
            ' there is no row 0, so the row below is used instead. Selecting row 5 gives paste 5
            ' and copy 4, and selecting row 1 gives paste 1 and copy 2.
            If iSelectedRow > 1 Then
                TargetRowCopy = (iSelectedRow - 1).GetRowRangeName()
                TargetRowCopyFriendly = CStr(iSelectedRow - 1)
            Else
                TargetRowCopy = (iSelectedRow + 1).GetRowRangeName()
                TargetRowCopyFriendly = CStr(iSelectedRow + 1)
            End If

        End If
        oRange = Nothing

        ' The form is shown only after all properties are filled, so the parent object it receives
        ' already carries the derived sheet and rows.
        objForm = New frmWizardAddAcc
        objForm.TheBook = objBook
        objForm.ParentObject = Me
        objForm.Show()
    End Sub

    ''' <summary>
    ''' The dollar-sign form is the absolute column address used for work, and the bare letter is
    ''' what gets displayed. Account type starts at 0.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        SourceAccSheet = "Lookup"
        SourceAccRange = "$A:$A"
        SourceAccRangeFriendly = "A"
        TargetAccRange = "$A:$A"
        TargetAccRangeFriendly = "A"
        AccountType = 0
    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Maps a range selection type to its display label. Any value outside the four cases leaves
    ''' the result as Nothing.
    ''' </summary>
    Public Function RangeSelectTypeDesc(ByVal eRST As CRangeSelector.eRangeSelectType) As String
        Select Case eRST
            Case CRangeSelector.eRangeSelectType.eBlock
                RangeSelectTypeDesc = "Cell Block"
            Case CRangeSelector.eRangeSelectType.eColumn
                RangeSelectTypeDesc = "Column"
            Case CRangeSelector.eRangeSelectType.eRow
                RangeSelectTypeDesc = "Row"
            Case CRangeSelector.eRangeSelectType.eCell
                RangeSelectTypeDesc = "Cell"
        End Select
    End Function
End Class
