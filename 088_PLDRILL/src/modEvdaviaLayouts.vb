' Builds report layouts in an Excel workbook by handing field lists and settings to late-bound COM
' layout generators that are created by ProgID. QuickLayout first works out a destination sheet
' and cell from an empty, R1C1-style or A1-style address. It then loads the row, column, page and
' measure fields and the source into a generator and calls Generate on the workbook.
' GenerateIncomeStatement forwards its lookup and grouping codes by name to a second generator and
' reports any error in a message box.
Option Strict Off
Option Explicit On
Module modEvdaviaLayouts
    Private Const HEADING_COLOUR As Integer = 49
    Private Const HEADING_INTERIOR_COLOUR As Integer = 15
    ''' <summary>
    ''' Excel number format with a thousands separator and two decimals; negatives are shown in red
    ''' parentheses and zero is shown as "-".
    ''' </summary>
    Private Const DEFAULT_NUMBER_FORMAT As String = "#,##0.00_);[Red](#,##0.00); ""-""_);_)"

    Public Sub QuickLayout(ByRef oBook As Microsoft.Office.Interop.Excel.Workbook, ByVal strRange As String, ByVal strDestRange As String, ByVal strPivot As String, ByVal arrRowFields As Object, ByVal arrColFields As Object, ByVal arrPageFields As Object, ByVal arrDatFields As Object, Optional ByVal RowColorHead As Integer = 1, Optional ByVal ColColorHead As Integer = 1, Optional ByVal PageColorHead As Integer = 1, Optional ByVal RowHeadBold As Boolean = True, Optional ByVal ColHeadBold As Boolean = True, Optional ByVal PageHeadBold As Boolean = True, Optional ByVal NoGridLines As Boolean = True, Optional ByVal ZoomWindow As Boolean = False, Optional ByVal ZoomFactor As Integer = 100, Optional ByVal FreezePanes As Boolean = True, Optional ByVal TotalColumns As Boolean = True, Optional ByVal TotalRows As Boolean = True, Optional ByVal SubTotalRowFields As Boolean = True, Optional ByVal SumValues As Boolean = True, Optional ByVal ReUsePivotCaches As Boolean = True, Optional ByVal NumberFormat As String = "", Optional ByVal HideBlanks As Boolean = True, Optional ByVal AutoSort As Boolean = False, Optional ByVal SubTotalRows As Boolean = False)
        Dim oSheet As Microsoft.Office.Interop.Excel.Worksheet
        Dim pTable1 As Microsoft.Office.Interop.Excel.PivotTable
        Dim pTable2 As Microsoft.Office.Interop.Excel.PivotTable
        Dim pCache1 As Microsoft.Office.Interop.Excel.PivotCache
        Dim pCount As Integer
        Dim rDest As Microsoft.Office.Interop.Excel.Range
        Dim oPField As Microsoft.Office.Interop.Excel.PivotField
        Dim i As Integer
        Dim bFound As Boolean
        Dim strTempSheet As String
        Dim lRow, lCol As Integer

        'Find correct sheet position in workbook and set sheet correctly
        ' If a cell is selected in the destination range, find the cell's address
        If strDestRange = "" Then
            ' An empty destination means a new worksheet is added and its top-left cell becomes
            ' the destination.
            oSheet = CType(oBook.Worksheets.Add, Microsoft.Office.Interop.Excel.Worksheet)
            rDest = oSheet.Range(oSheet.Cells(1, 1), oSheet.Cells(1, 1))
            ' The destination string is rewritten in sheet!R1C1 form so it reads the same as an
            ' address the caller supplied.
            strDestRange = oSheet.Name & "!R1C1"
            ' Moving the sheet after the current last worksheet puts the new sheet at the end of
            ' the workbook.
            oSheet.Move(, oBook.Worksheets(oBook.Worksheets.Count))
        Else
            If InStr(strDestRange, "!") <> 0 Then
                ' The sheet name is the text before the first "!", for example "Data" from
                ' "Data!B2".
                strTempSheet = Left$(strDestRange, InStr(strDestRange, "!") - 1)
                oSheet = oBook.Worksheets(strTempSheet)
            Else
                ' Without a sheet prefix the address is taken relative to whichever sheet is
                ' active.
                oSheet = oBook.ActiveSheet
            End If
            ' Treated as R1C1 only when the part after "!" matches R digits C digits and contains
            ' nothing but digits, R and C; "Data!R5C3" passes, while "Data!B2" fails and is read
            ' as an A1 address below.
            If InStr(strDestRange, "!") <> 0 AndAlso Mid(strDestRange, InStr(strDestRange, "!") + 1) Like "R#*C#*" AndAlso Not Mid(strDestRange, InStr(strDestRange, "!") + 1) Like "*[!0-9RC]*" Then
                strDestRange = Mid(strDestRange, InStr(strDestRange, "!") + 1)
                ' The row is the digits between the first R and the first C; for "R12C4" that is
                ' Mid(s, 2, 2) = "12", which becomes an Integer through implicit conversion under
                ' Option Strict Off.
                lRow = Mid(strDestRange, InStr(strDestRange, "R") + 1, InStr(strDestRange, "C") - (InStr(strDestRange, "R") + 1))
                ' The column is everything after the first C, so "4" for "R12C4".
                lCol = Mid(strDestRange, InStr(strDestRange, "C") + 1)
                rDest = oSheet.Range(oSheet.Cells(lRow, lCol), oSheet.Cells(lRow, lCol))
            Else
                ' Any sheet prefix is stripped so Range receives only the A1 address on the sheet
                ' chosen above.
                If InStr(strDestRange, "!") <> 0 Then
                    strDestRange = Mid(strDestRange, InStr(strDestRange, "!") + 1)
                    rDest = oSheet.Range(strDestRange)
                Else
                    rDest = oSheet.Range(strDestRange)
                End If
            End If
        End If

        ' ProgID lookup happens at run time, so a missing or unregistered component fails here and
        ' not at compile time.
        Dim LO As Object = CreateObject("PLPLUGE.CEvdaviaLayoutGenerator")

            ' All fields and the source must be set before Generate, which reads them.
            LO.AddRowFields(arrRowFields)
            LO.AddColumnFields(arrColFields)
            LO.AddPageFields(arrPageFields)
            LO.AddMeasureFields(arrDatFields)
            LO.SourceSheet = strRange

            ' The generator builds the layout inside the workbook it is given.
            LO.Generate(oBook)

        ' Releasing the reference lets the COM object be freed.
        LO = Nothing

    End Sub
    Public Sub GenerateIncomeStatement(ByRef TheBook As Microsoft.Office.Interop.Excel.Workbook, ByVal LayoutCode As String, ByVal AccountType As String, Optional ByVal LookupSheetName As String = "Lookup", Optional ByVal RowColCode As String = "AN", Optional ByVal RowColDesc As String = "AD", Optional ByVal RowGroupByCol As String = "CD", Optional ByVal RowGroupByColIdentifier As String = "CC", Optional ByVal ColGroupCode As String = "", Optional ByVal PageGroupCode As String = "", Optional ByVal Measures As String = "", Optional ByRef Unattended As Boolean = False)

        ' Any failure, including failing to create the COM object, jumps to ErrorHandler.
        On Error GoTo ErrorHandler

        Dim LO As Object = CreateObject("PLPLUGE.CLayoutGenerator")

            ' Arguments go by name to the late-bound method; ColGroupDesc is always passed as an
            ' empty string.
            LO.GenerateLayout(TheBook:=TheBook, LayoutCode:=LayoutCode, AccountType:=AccountType, LookupSheetName:=LookupSheetName, RowColCode:=RowColCode, RowColDesc:=RowColDesc, RowGroupByCol:=RowGroupByCol, RowGroupByColIdentifier:=RowGroupByColIdentifier, ColGroupCode:=ColGroupCode, ColGroupDesc:="", PageGroupCode:=PageGroupCode, Measures:=Measures)

        LO = Nothing

        ' Leaving here stops the success path from falling into the handler.
        Exit Sub
ErrorHandler:
        ' Error 5 gets a fixed message asking for the latest version; every other error shows its
        ' own description.
        If Err.Number = 5 Then
            MsgBox("Please make sure that you are using the latest version of Evdavia", MsgBoxStyle.Exclamation, "Evdavia FA Error")
        Else
            MsgBox(Err.Description, MsgBoxStyle.Exclamation, "Evdavia FA Error")
        End If
    End Sub


End Module
