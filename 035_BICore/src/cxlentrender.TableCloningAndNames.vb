' Copies an ADO recordset into a freshly rebuilt database table through ADOX, and deletes Excel
' workbook names that point at a given sheet. CloneTableExist drops and recreates the target table
' with column types mapped from the source fields, then copies every remaining source row into it,
' raising ETLStatus as it goes. Names are removed either by scanning the workbook directly or
' through Ar_NAMESSHEET, a name-to-sheet array that BuildNameSheetLookupArray fills once using
' RangeSheetName and IsRangeWorkbookScoped. Other helpers probe how many columns a table accepts,
' re-fire a sheet's activate event, and strip line breaks from field names.
Imports ALBICORE.ALBICore
Imports BICore.bicolors
Imports Microsoft.Office.Interop
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class CXLentRender

    ''' <summary>
    ''' Running total of names deleted by RemoveNamesByScan; it only grows here and is never reset.
    ''' </summary>
    Private gintNamesDeleted As Integer
    ''' <summary>
    ''' Cached name-to-sheet array used by RemoveNamesByLookup; once it holds an array it is reused
    ''' as is, so names added or deleted later are not reflected in it.
    ''' </summary>
    Private Ar_NAMESSHEET As Object
    ''' <summary>
    ''' Running total of names deleted by RemoveNamesByLookup.
    ''' </summary>
    Private gintNamesDeletedByLookup As Integer

#Region "ETL"
    ''' <summary>
    ''' Rebuilds table Name from the fields of rstX, then appends rows from rstX's current position
    ''' to EOF, leaving rstX at EOF. Column creation and row copying both stop before the field
    ''' whose count reaches MaxColumnsToClone, so a limit of 3 clones two columns.
    ''' </summary>
    Public Function CloneTableExist(ByRef Connection As ADODB.Connection, Name As String, ByRef rstX As ADODB.Recordset, MaxColumnsToClone As Integer) As Boolean

        Dim cat As New ADOX.Catalog
        cat.ActiveConnection = Connection
        On Error Resume Next

        ' Under Resume Next a missing table raises nothing, so the dropped status is reported
        ' whether or not a table existed.
        cat.Tables.Delete(Name)

        RaiseEvent ETLStatus(GLOB.AXLentAdmin.GetLabel("STAT_ETL_DROPPED_TARG", Name))
        On Error GoTo 0

        Dim t As New ADOX.Table

        Dim fld As ADODB.Field, c As ADOX.Column, CNT As Integer
        Dim int_Field_Name As String
        t.Name = Name
        CNT = 1
        ' The table is added to the catalog before it has columns, so each column append changes
        ' the live table and a rejected column can be reported on its own.
        cat.Tables.Append(t)

        For Each fld In rstX.Fields
            If Not IsIn(New Object() {
        ADODB.DataTypeEnum.adBinary,
        ADODB.DataTypeEnum.adBoolean,
        ADODB.DataTypeEnum.adChar,
        ADODB.DataTypeEnum.adCurrency,
        ADODB.DataTypeEnum.adDate,
        ADODB.DataTypeEnum.adDouble,
        ADODB.DataTypeEnum.adGUID,
        ADODB.DataTypeEnum.adInteger,
        ADODB.DataTypeEnum.adLongVarBinary,
        ADODB.DataTypeEnum.adLongVarChar,
        ADODB.DataTypeEnum.adLongVarWChar,
        ADODB.DataTypeEnum.adNumeric,
        ADODB.DataTypeEnum.adSingle,
        ADODB.DataTypeEnum.adSmallInt,
        ADODB.DataTypeEnum.adUnsignedTinyInt,
        ADODB.DataTypeEnum.adVarBinary,
        ADODB.DataTypeEnum.adVarChar,
        ADODB.DataTypeEnum.adVarWChar,
        ADODB.DataTypeEnum.adWChar,
        ADODB.DataTypeEnum.adDBTimeStamp}, fld.Type) Then
            End If
            ' Booleans become integers, date and time kinds become adDate, char and varchar become
            ' wide varchar of the same size, tiny ints widen to small ints, and other types copy
            ' the ADO type. Every column is nullable because null source values are skipped when
            ' copying rows.
            c = New ADOX.Column
            int_Field_Name = fld.Name
            c.Name = int_Field_Name
            If (fld.Type = ADODB.DataTypeEnum.adBoolean) Then
                c.Type = ADOX.DataTypeEnum.adInteger
                c.Attributes = ADOX.ColumnAttributesEnum.adColNullable
            Else
                If (fld.Type = ADODB.DataTypeEnum.adDBTimeStamp) Or (fld.Type = ADODB.DataTypeEnum.adDBDate) Or (fld.Type = ADODB.DataTypeEnum.adDBTime) Then
                    c.Type = ADOX.DataTypeEnum.adDate
                    c.Attributes = ADOX.ColumnAttributesEnum.adColNullable
                Else
                    If (fld.Type = ADODB.DataTypeEnum.adLongVarChar) Then
                        c.Type = ADOX.DataTypeEnum.adLongVarWChar
                        c.Attributes = ADOX.ColumnAttributesEnum.adColNullable
                        c.DefinedSize = fld.DefinedSize
                    Else
                        If (fld.Type = ADODB.DataTypeEnum.adVarChar) Then
                            c.Type = ADOX.DataTypeEnum.adVarWChar
                            c.Attributes = ADOX.ColumnAttributesEnum.adColNullable
                            c.DefinedSize = fld.DefinedSize
                        Else
                            If (fld.Type = ADODB.DataTypeEnum.adChar) Then
                                c.Type = ADOX.DataTypeEnum.adVarWChar
                                c.Attributes = ADOX.ColumnAttributesEnum.adColNullable
                                c.DefinedSize = fld.DefinedSize
                            Else
                                If (fld.Type = ADODB.DataTypeEnum.adTinyInt) Then
                                    c.Type = ADOX.DataTypeEnum.adSmallInt
                                    c.Attributes = ADOX.ColumnAttributesEnum.adColNullable
                                    c.DefinedSize = fld.DefinedSize
                                Else
                                    c.Type = fld.Type
                                    c.DefinedSize = fld.DefinedSize
                                    c.Attributes = ADOX.ColumnAttributesEnum.adColNullable
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            c.Precision = fld.Precision
            On Error Resume Next
            t.Columns.Append(c, ADOX.DataTypeEnum.adVarWChar)

            ' Whether this code or any other error occurs, the user is asked: Yes raises
            ' USER_CANCELLED, while No keeps the columns added so far and stops adding more.
            If Err.Number = -2147467259 Then
                'Error File too large (wrong sys thouht enfine  not installed as example)
                If MsgBox(Name + "." + int_Field_Name + " : ERR : " + Err.Description + vbCrLf + vbCrLf + "Abort?", MsgBoxStyle.Question + vbYesNo, "Clone Table Error") = vbYes Then
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                End If
                ' CNT is the position of the failing column, so the row loop below stops before
                ' it. For example, if column 4 fails, the limit becomes 4 and only fields 1 to 3
                ' are copied.
                MaxColumnsToClone = CNT
                Exit For
            End If
            If Not (Err.Number = 0) Then
                If MsgBox(Name + "." + int_Field_Name + " : ERR : " + Err.Description + vbCrLf + vbCrLf + "Abort?", MsgBoxStyle.Question + vbYesNo, "Clone Table Error") = vbYes Then
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                End If
                MaxColumnsToClone = CNT
                Exit For
            End If
            On Error GoTo 0

            CNT = CNT + 1
            If Not CNT < MaxColumnsToClone Then Exit For
        Next
        RaiseEvent ETLStatus("Created Targ Table:" + Name)
        cat = Nothing

        Dim rcs As New ADODB.Recordset
        ' Double quotes are stripped from the name for the SELECT, and the dynamic optimistic
        ' cursor allows AddNew on the result.
        rcs.Open("SELECT * FROM " + Replace(Name, Chr(34), ""), Connection, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
        Dim strTmp As String
        Dim strErr As String

        Do While Not rstX.EOF
            rcs.AddNew()
            CNT = 1
            For Each fld In rstX.Fields
                On Error Resume Next
                ' Null source values are not assigned, so the new column keeps its null.
                If Not IsDBNull(fld.Value) Then
                    rcs.Fields(fld.Name).Value = fld.Value
                End If
                ' For this error code, the field and value are added to a report, the row is
                ' cancelled, and copying moves on to the next source row. Any other error cancels
                ' the row, closes the target, and re-raises the error's description.
                If Err.Number = -2147217887 Then
                    On Error GoTo 0
                    strTmp = strTmp & "PRECISION ERR : " & fld.Name & " : " & fld.Value & vbCrLf
                    rcs.CancelUpdate()
                    Exit For
                Else
                    If (Not (Err.Number = 0)) Then
                        strErr = Err.Description
                        On Error GoTo 0
                        rcs.CancelUpdate()
                        rcs.Close()
                        Call Err.Raise(vbObjectError, "", strErr)
                    Else
                        On Error GoTo 0
                    End If
                End If
                CNT = CNT + 1
                If Not CNT < MaxColumnsToClone Then Exit For
            Next
            ' A cancelled row is no longer being edited, so only rows still in edit mode are
            ' saved.
            If rcs.EditMode <> ADODB.EditModeEnum.adEditNone Then rcs.Update()

            rstX.MoveNext()

        Loop
        rcs.Close()
        ' All precision problems are reported together in one status message after the load.
        If strTmp <> "" Then RaiseEvent ETLStatus(strTmp)
        RaiseEvent ETLStatus("Loaded Table:" + Name)

    End Function
    ''' <summary>
    ''' Appends integer columns Field1, Field2 and so on to a scratch table until an append fails or
    ''' 10000 have been tried. If column N fails it returns N, one more than the columns created; if
    ''' none fail it returns 10001. The scratch table is left in place, and the next call deletes it
    ''' first.
    ''' </summary>
    Private Function GetMaxColsAllowed(ByRef Connection As ADODB.Connection) As Integer
        Dim cat As New ADOX.Catalog
        cat.let_ActiveConnection(Connection)

        If DoesTableExist("tmp_test_column_max", Connection) Then
            cat.Tables.Delete("tmp_test_column_max")
        End If

        Dim T As New ADOX.Table
        T.Name = "tmp_test_column_max"
        cat.Tables.Append(T)

        Dim C As ADOX.Column, CNT As Integer
        CNT = 1
        Do
            C = New ADOX.Column
            With C
                .Name = "Field" & CStr(CNT)
                .Type = ADOX.DataTypeEnum.adInteger
            End With
            On Error Resume Next
            T.Columns.Append(C, ADOX.DataTypeEnum.adVarWChar)
            If (Err.Number = 0) Then
                On Error GoTo 0
            Else
                'error too far
                On Error GoTo 0
                Exit Do
            End If

            CNT = CNT + 1
        Loop Until CNT > 10000

        Return CNT
    End Function


#End Region

#Region "WorkbookClone"

#End Region

#Region ""
    Public Sub RemoveNamesByScan(ByRef TheBook As Object, SheetName As String)
        Dim I As Integer
        Dim N As String
        On Error GoTo L0
        For I = TheBook.Names.count To 1 Step -1
            With TheBook
                N = .Names.Item(I).Name
                If IsRangeOnRawDataSheet(TheBook, .Names.Item(I).Name, SheetName) Then
                    .Names.Item(I).Delete()
                    gintNamesDeleted += 1
                End If
                ' N is cleared after each name, so an error raised outside a name's processing
                ' reports an empty name.
                N = ""
            End With
        Next I

        Exit Sub
L0:
        ' Any failure while scanning, testing or deleting ends the scan here, reporting the error
        ' text and the name being handled.
        GLOB.AXLentAdmin.Errors("ERROR_REMOVING_NAMING_RANGES").RaiseMe(New Object() {Err.Description, N})
    End Sub
    Public Sub RemoveNamesByLookup(ByRef TheBook As Object, SheetName As String)
        Dim I As Integer
        Dim N As String
        Dim lastI As Integer
        On Error GoTo L0

        ' A workbook without names returns Nothing, which is not an array, so such a workbook is
        ' looked up again on every call.
        If Not IsArray(Ar_NAMESSHEET) Then Ar_NAMESSHEET = BuildNameSheetLookupArray(TheBook)
        If IsArray(Ar_NAMESSHEET) Then
            lastI = LBound(Ar_NAMESSHEET, 2)
            For I = lastI To UBound(Ar_NAMESSHEET, 2)
                ' Workbook-scoped names are stored with an empty sheet, so they match only when
                ' SheetName is empty.
                If Ar_NAMESSHEET(2, I) = SheetName Then
                    N = Ar_NAMESSHEET(1, I)
                    TheBook.Names.Item(N).Delete()
                    gintNamesDeletedByLookup += 1
                End If
            Next I

        End If

        Exit Sub
L0:
        GLOB.AXLentAdmin.Errors("ERROR_REMOVING_NAMING_RANGES").RaiseMe(New Object() {Err.Description, N})
    End Sub

    Public Function BuildNameSheetLookupArray(ByRef TheBook As Object) As Object

        Dim N As String
        Dim I As Integer
        Dim ar_NameSheet(,) As String
        Dim NameCount As Integer = TheBook.Names.count
        If NameCount > 0 Then
            ' Upper bounds (2, count) give zero-based dimensions, so row 0 and column 0 stay
            ' unfilled. Names sit in row 1 and their sheets in row 2, at columns 1 to count; three
            ' names give a 3 by 4 array.
            ReDim ar_NameSheet(2, TheBook.Names.count)


            For I = TheBook.Names.count To 1 Step -1
                With TheBook
                    N = .Names.Item(I).Name
                    ar_NameSheet(1, I) = N
                    ar_NameSheet(2, I) = RangeSheetName(TheBook, N)
                End With
            Next I
            Return VB6.CopyArray(ar_NameSheet)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' A name containing "!" takes its sheet from the text before it with quotes removed, so "'Raw
    ''' Data'!Total" gives "Raw Data". Workbook-scoped names give an empty string, and other names
    ''' are resolved through Application.Range. Any error ends the function without a sheet name.
    ''' </summary>
    Private Function RangeSheetName(ByRef TheWorkbook As Object, RangeName As String) As String
        On Error GoTo L0
        Dim C As Integer = InStr(RangeName, "!")

        Dim SheetName As String
        If C > 0 Then
            SheetName = Replace(Left(RangeName, C - 1), "'", "")
        Else

            If IsRangeWorkbookScoped(TheWorkbook, RangeName) Then
                SheetName = String.Empty
            Else
                SheetName = TheWorkbook.Application.Range(RangeName).Worksheet.Name
            End If
        End If
        Return SheetName
L0:
        SheetName = ""
        Err.Clear()
        Exit Function
    End Function

    Private Function IsRangeWorkbookScoped(ByRef TheWorkbook As Object, RangeName As String) As Boolean
        Dim A As Object = TheWorkbook.Names.Item(RangeName)
        ' Excel makes a name's Parent the workbook for workbook-level names and the worksheet for
        ' sheet-level ones.
        Return A.Parent Is TheWorkbook
    End Function

#End Region

#Region "IXSANIX SHEET VISIOBILAY HANDLIG"
    ''' <summary>
    ''' Activates another sheet and then the original again, so the original's activate event fires.
    ''' The other sheet is the first one that is neither active nor named MENU in any case. Nothing
    ''' happens when the workbook has only one sheet. Errors are trapped only when IgnoreErrors is
    ''' set, and are then traced if tracing is on.
    ''' </summary>
    Private Sub ForceSheetActivateEventToFire(ByRef TheBook As Object, Optional IgnoreErrors As Boolean = False)
        ' Excel silent bug fix
        'http://support.microsoft.com/kb/213671

        Dim PrevIndex As Integer
        Dim PrevVisibility As Integer
        Dim OldActiveSheet As Excel.Worksheet
        Dim ForceSheet As Excel.Worksheet
        Dim ForceIndx As Integer

        If IgnoreErrors Then
            On Error GoTo L0
        End If
        OldActiveSheet = TheBook.ActiveSheet
        PrevIndex = OldActiveSheet.Index
        Dim I As Integer, C As Integer

        C = CInt(TheBook.Sheets.count)
        If C > 1 Then

            For I = 1 To C
                If Not I = PrevIndex Then
                    If UCase(TheBook.Sheets(I).Name) <> "MENU" Then
                        ForceIndx = I
                        Exit For
                    End If
                End If
            Next I
            If Not ForceIndx = 0 Then
                ForceSheet = TheBook.Sheets(ForceIndx)
            End If

            If Not ForceSheet Is Nothing Then
                PrevVisibility = ForceSheet.Visible
                ' -1 is xlSheetVisible; any hidden state is lifted for the activation and restored
                ' straight after.
                If (Not (PrevVisibility = -1)) Then
                    ' The activation event does not fire for a sheet that is not visible
                    ForceSheet.Visible = Excel.XlSheetVisibility.xlSheetVisible
                    CType(ForceSheet, Excel._Worksheet).Activate()
                    ForceSheet.Visible = PrevVisibility

                Else
                    CType(ForceSheet, Excel._Worksheet).Activate()

                End If
            End If

            CType(OldActiveSheet, Excel._Worksheet).Activate()

        End If
        ForceSheet = Nothing
        OldActiveSheet = Nothing
        Exit Sub
L0:
        If gblnTracing Then
            TraceLogMsg("Error : ForceSheetActivateEvent : " + Err.Description, "CALL ROUTINE")
        End If
    End Sub
    ''' <summary>
    ''' Cleans the passed array in place. Trim runs before the line breaks are removed, so " A "
    ''' &amp; vbCrLf becomes "A " and keeps the space that stood before the break.
    ''' </summary>
    Private Sub CLeanFieldNames(ByRef FieldSourceNames As Object)
        Dim I As Integer
        Dim A As String
        For I = LBound(FieldSourceNames) To UBound(FieldSourceNames)
            A = FieldSourceNames(I)
            A = Trim(A)
            A = Replace(A, vbCrLf, "")
            A = Replace(A, vbCr, "")
            A = Replace(A, vbLf, "")
            FieldSourceNames(I) = A
        Next I
    End Sub

#End Region

End Class
