Option Strict Off
Option Explicit On

Friend Class frmZeroing
	Inherits System.Windows.Forms.Form
  Private Const EXCEL_GENIE_DATA_START_ROW_NAMED_RANGE As String = "XLGENIE_DATASTART_ROW"

  Private moBook As Microsoft.Office.Interop.Excel.Workbook
	'Fields needed
  Public WriteOnly Property TheWorkBook As Microsoft.Office.Interop.Excel.Workbook
    Set(ByVal value As Microsoft.Office.Interop.Excel.Workbook)
      ' Set this before showing the form; Load passes moBook to PutFormIntoExcel.
      moBook = value
      arsColumn.TheWorkBook = value
      arsRowSelection.TheWorkBook = value
    End Set
  End Property

  ''' <summary>
  ''' Only one selector stays active at a time.
  ''' </summary>
  Private Sub arsColumn_Activated(ByVal Sender As Object, ByVal e As System.EventArgs) Handles arsColumn.Activated
    arsRowSelection.Active = False
  End Sub

  Private Sub arsRowSelection_Activated(ByVal Sender As Object, ByVal e As System.EventArgs) Handles arsRowSelection.Activated
    arsColumn.Active = False
  End Sub

  ''' <summary>
  ''' Hides each row of the row selection whose cells in the chosen columns are all zero or empty.
  ''' </summary>
  Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
    Dim sRowRange As String = arsRowSelection.RangeAddress
    Dim oRow As Microsoft.Office.Interop.Excel.Range
    Dim vCol As Object
    Dim vValue As Object
    Dim bZero As Boolean

    On Error GoTo errhand
    AdjustRowRangeIfExcelGenieSheet(sRowRange)
    If sRowRange <> "GENIE_SKIP_HIDE_ZEROES" Then
      If chkUnhideFirst.CheckState = System.Windows.Forms.CheckState.Checked Then moBook.ActiveSheet.Range(sRowRange).EntireRow.Hidden = False
      For Each oRow In moBook.ActiveSheet.Range(sRowRange).Rows
        bZero = True
        For Each vCol In Split(MakeColumnList(arsColumn.RangeAddress), ",")
          vValue = moBook.ActiveSheet.Cells(oRow.Row, vCol).Value
          If IsNumeric(vValue) Then
            If CDbl(vValue) <> 0 Then bZero = False
          ElseIf CStr(vValue & "") <> "" Then
            bZero = False
          End If
        Next
        If bZero Then oRow.EntireRow.Hidden = True
      Next
    End If
    Me.Close()
    Exit Sub

errhand:
    MsgBox("An error occurred. The error was: - " & vbCrLf & vbCrLf & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")
  End Sub

  Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
    Me.Close()
  End Sub
  ''' <summary>
  ''' Rewrites the caller's string in place, and only when the active sheet has the data-start name.
  ''' </summary>
  Private Sub AdjustRowRangeIfExcelGenieSheet(ByRef RowRangeToAdjust As String)
    'THIS IS NOT LIKE IN PLDIRECT WHERE WE COMPARE RANGES TO A RANGE NAME TO SEE DATA START
    'THIS IS A WEIRD FORM WHERE YOU CAN SKIP ROWS, SO IF YOU ARE IN A GENIE SHEET (GOT SKIP HIDE ZEROS MODE) 
    'AND YOU HAVE TYPED THE VALUE FOR STARTROW AND ENDROW WELL WE HAVE NO WAY OF KNOWING IF THOSE ARE SKIP ROWS OR NOT
    'THEREFORE WE REALLY CANNOT TIE OUR HIDE ROW RANGE TO THE DATASTART_ROW 
    Dim RangeString As String = EXCEL_GENIE_DATA_START_ROW_NAMED_RANGE
        Dim nRow As Object
        Dim nNewRowRange As Object
        Dim nIntersectionRange As Object

        'IF THE USER TYPED HIS RANGES IN FOR A GENIE SHEET WE MUST ADJUST
        ' TO THE EXCEL_GENIE_DATA_START_ROW_NAMED_RANGE
        If modExcelExtensions.DoesRangeExist(RangeString, CType(moBook.ActiveSheet, Microsoft.Office.Interop.Excel.Worksheet), False) = True Then
            nRow = moBook.ActiveSheet.Range(EXCEL_GENIE_DATA_START_ROW_NAMED_RANGE)
            ' Empty input is widened to column A so that the intersection yields the whole data
            ' area.
            If RowRangeToAdjust = "" Then
                'WE NEED TO PUT ALL THE RANGE IN OR WE LOSE ALL SKIP ROWS
                RowRangeToAdjust = "A:A" 'AT LEAST CHANGE FROM NULL TO SOMETHING SO WE ARE NOT FOOLED
            End If
            ' Rows from the data-start row to the sheet's last row; with the name on row 12 of a
            ' 1,048,576-row sheet this is "12:1048576".
            nNewRowRange = moBook.ActiveSheet.Range(nRow.Row & ":" & moBook.ActiveSheet.Rows.Count)
            nIntersectionRange = moBook.Application.Intersect(nNewRowRange, moBook.ActiveSheet.Range(RowRangeToAdjust))
            If nIntersectionRange IsNot Nothing Then
                RowRangeToAdjust = nIntersectionRange.Address
            Else 'NOTHING INTERSECTS, WE ARE IN DATA ENTRY ZONE
                ' Not an address: when the chosen rows lie entirely above the data start, the
                ' caller gets this marker text instead.
                RowRangeToAdjust = "GENIE_SKIP_HIDE_ZEROES" 'SEEMS FAIRLY UNIQUE
            End If
            nIntersectionRange = Nothing
        End If
    End Sub
    Private Function GetVFKeyIn() As String
        GetVFKeyIn = "VF_KEY_PLACEHOLDER"
    End Function

  Private Sub frmZeroing_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load

    PutFormIntoExcel(Me.Handle.ToInt32, moBook)
    'assign all captions from rsources file
    With GRES
      Me.Text = .FORM_ZEROING_HEADER_TEXT
      Me.lblRowSelection.Text = .lblRowSelection
      Me.lblColumn.Text = .lblColumn
      Me.cmdCancel.Text = .BTNCANCEL
      Me.cmdOk.Text = .BTNOK
    End With
  End Sub

  Private Sub frmZeroing_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
    ' Clears the window parent on close, pairing with PutFormIntoExcel in Load.
    SetParent(Me.Handle.ToInt32, 0)
  End Sub
End Class
