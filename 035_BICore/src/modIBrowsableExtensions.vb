Option Strict Off
Option Explicit On

Imports PLLIB


Module modIBrowsableExtensions

    ''' <summary>
    ''' Default minimum version for every DLL checked by GetCompatableDLLVersion, except
    ''' PLBIUPDATESDK.
    ''' </summary>
    Public Const CURR_DLL_SUPPORT_MIN As String = "6.0.5" 'The current DLL interface level required
    Public Const PASSWORD_MAX_LEN = 100

    Public Const eSQLETLEdit As Short = 60
    Public Const eSQLEditRTF As Short = 61
    Public Const eSelectConnCacheMultiple As Short = 62 'Select multiple items from the connection cache
    Public Const eSelectODBCDriver As Short = 63
    Public Const eSelectMYOBODBCDriver As Short = 64
    Public Const eSelectTextItemFromFile As Short = 65

    Function FieldFactory(ByRef Name As String, ByRef [Alias] As String, ByRef TType As Integer, ByRef Length As Integer, ByRef EditMethod As PLLIB.enumEditMethod, Optional ByRef AdvancedOption As Boolean = False, Optional ByRef ComboIDArray As Object = Nothing, Optional ByRef ComboDescArray As Object = Nothing, Optional ByRef ObjectTypeID As String = "") As PLLIB.Cfield

        Dim retObj As PLLIB.Cfield

        retObj = New PLLIB.Cfield

        ' A lookup-box field may come without arrays, as its values are fetched from the source
        ' when it opens; arrays given to it are checked like a combo's.
        If EditMethod = PLLIB.enumEditMethod.eEditMethCombo Or (EditMethod = PLLIB.enumEditMethod.eEditMethLookUpBox And (IsArray(ComboIDArray) Or IsArray(ComboDescArray))) Then

            ' The ID and description arrays are paired by index, so both must be arrays with the
            ' same lower and upper bounds.
            If Not (IsArray(ComboIDArray) And IsArray(ComboDescArray)) Then ' Can't verify integrity: Make this developer proof (i.e. while just playing around we know that everyhing should work fine)
                Err.Raise(vbObjectError, "", _
                     "Program Logic Error: Reference values must be supplied to a Combo Edit Field: [" & [Alias] & "]")
            Else
                If Not (UBound(ComboIDArray) = UBound(ComboDescArray)) Or Not (LBound(ComboIDArray) = LBound(ComboDescArray)) Then ' Check bounds and counts match
                    Err.Raise(vbObjectError, "", _
                        "Program Logic Error: Reference ID count does not match Description Count for Combo Values: [" & [Alias] & "]")
                End If
            End If

        End If

        If ObjectTypeID <> "" Then
            ' Alias is ByRef, so the caller's variable also receives the looked-up text. The
            ' current alias serves as both key and default.
            [Alias] = GResourceManager(ObjectTypeID, [Alias], [Alias])
        End If


        With retObj
            .Name = Name
            .Alias = [Alias]
            .TType = TType
            .Length = Length
            .EditMethod = EditMethod
            .Advanced = AdvancedOption

            .ComboIDArray = ComboIDArray                ' This is the set of physical values
            .ComboDescArray = ComboDescArray            ' This is the set of viewable values
        End With

        FieldFactory = retObj

    End Function

    Public Sub SeekByItemData(ByRef data As PLLIB.IBrowsable, ByRef Control As Object)
        data.SSeek(Control.ItemData(Control.ListIndex))
    End Sub


    Public Function TryGetIcon(Key As String) As Icon
        ' GetObject returns Nothing for an unknown name, so a missing icon gives Nothing rather
        ' than an error. Resource names must be upper case after the "ico" prefix.
        Return DirectCast(My.Resources.ResourceManager.GetObject("ico" & Key.ToUpperInvariant()), Icon)
    End Function
    Public Function TryGetImage(Key As String) As Image
        ' The key is upper-cased, so only upper-case resource names can match; use
        ' TryGetImageCaseSensitive for others.
        Return DirectCast(My.Resources.ResourceManager.GetObject(Key.ToUpperInvariant()), Image)
    End Function
    Function TryGetImageCaseSensitive(Key As String) As Image
        Return DirectCast(My.Resources.ResourceManager.GetObject(Key), Image)
    End Function

    Public Sub DeleteIBrowsableAndChildren(ByRef O As PLLIB.IBrowsable, Optional ByRef DataObj As CData = Nothing)
        If DataObj Is Nothing Then DataObj = GData

        Dim Deletable As PLLIB.IDeletable

        ' First delete any children it may have (just the rules! sub-total items are auto re-generated)
        If Not O.Children Is Nothing Then
            With O.Children
                .Refresh() ' This is new! Must make sure that the data controllers are refreshed before determining the status of the children

                If TypeOf O.Children Is PLLIB.IDeletable Then
                    Deletable = DirectCast(O.Children, PLLIB.IDeletable)
                End If

                ' Children are only removed when their collection implements IDeletable; otherwise
                ' only the parent row is deleted.
                If Not Deletable Is Nothing Then
                    While Not .EOF
                        Deletable.Delete()

                        ' When deleting we implicitly move to the previous (or first) therefore we need to cater for data providers that also
                        ' do this should they take part in childrent deletion actions
                        If Not GData.IsConnectionForSQLCE Then
                            ' Each pass deletes the current child and then advances. For SQLCE the
                            ' delete can leave the cursor at BOF or EOF, where MoveNext would
                            ' fail, so it is skipped there.
                            .MoveNext()
                        Else
                            If Not .EOF And Not .BOF Then
                                .MoveNext()
                            End If
                        End If
                    End While
                End If

            End With
        End If

        Dim TABLE_NAME_STR As String
        ' The table to delete from comes from the ADO "Unique Table" property, or the DataMember
        ' for SQLCE. When it is blank the row is deleted through the recordset itself.
        If GData.IsConnectionForSQLCE = False Then
            TABLE_NAME_STR = CStr(O.RawData.Properties("Unique Table").Value)
        Else
            TABLE_NAME_STR = O.RawData.DataMember
        End If

        ' Now delete the parent
        If Len(Trim(TABLE_NAME_STR)) > 0 Then
            Dim SQL As String
            SQL = DataObj.GetDeleteSQL(TABLE_NAME_STR) & " WHERE id = " & CStr(O.ID)
            DataObj.ExecTransaction(SQL)
            O.Refresh()
        Else
            O.RawData.Delete()
        End If

    End Sub

    Public Sub DeleteIBrowsableIfNoChildren(ByRef O As PLLIB.IBrowsable)
        ' if this is XLStandardReports then we may be deleting the owner
        Dim Deletable As PLLIB.IDeletable

        ' Groups that still own reports cannot be deleted; the error lists the report names one
        ' per line.
        If TypeOf O Is CXLentGroup Then
            Dim arrRP As Object
            arrRP = modMetaData.GetReports(O.ID, "rp.name")
            If Not IsNothing(arrRP) Then
                GLOB.AXLentAdmin.Errors("DEL_CHILDREN_REPORTS_FIRST").RaiseMe(New Object() {modCommonExtensionsIII.Array1DToString(modCommonExtensions.Array2DTo1D(arrRP, -1), vbCrLf, True, False)})
            End If
        End If

        O.Children.Refresh() 'This may look a little verbose but you should check the code to the eNoDelete method in modEditAllExtensions
        'to understand why this is (and needs to be) done.
        If O.Children.NoData Then
            If Not GData.IsConnectionForSQLCE Then
                O.RawData.Delete()
            Else
                Dim SQL As String
                SQL = GData.GetDeleteSQL(O.RawData.DataMember) & " WHERE id = " & CStr(O.ID)
                GData.ExecTransaction(SQL)
            End If
            ' Requeried so the recordset no longer shows the deleted row.
            O.RawData.Requery() 'Or just let it go and throw an error!
        Else
            GLOB.AXLentAdmin.Errors("DEL_CHILDREN_FIRST").RaiseMe(O.TypeName, O.Children.TypeName)
        End If
    End Sub

    Sub msub_IEditable_Update(ByRef Fields As Collection, ByRef Ibrowse As PLLIB.IBrowsable, Optional ByVal DirectActionUpdate As Boolean = False, Optional ByVal NoRequery As Boolean = False, Optional ByVal BaseTableName As String = "", Optional ByRef DataObj As CData = Nothing, Optional UseDBTransaction As Boolean = True)

        Dim lngFieldIndex As Integer
        Dim rs As ADODB.Recordset

        Dim BUpdated As Boolean

        Dim sql As String ' SQL for getting edit/write information
        Dim rs_e As ADODB.Recordset
        Dim bUseTrans As Boolean

        Dim OriginalID As Integer
        Dim origrs As ADODB.Recordset

        On Error GoTo Err

        If DataObj Is Nothing Then DataObj = GData

        BUpdated = False
        ' The id is taken before any close or requery so the caller's recordset can be
        ' repositioned on this row afterwards.
        OriginalID = Ibrowse.ID()
        origrs = Ibrowse.RawData

        ' Will we need to use a DB transaction
        If UseDBTransaction Then
            DataObj.Connection().BeginTrans()
            bUseTrans = True
        End If

        If DirectActionUpdate Or GSesh("SQLCESVD") Then
            ' The direct and SQLCE paths always call Update, even when no field below is writable.
            BUpdated = True

            If Not GSesh("SQLCESVD") Then
                ' This classic provider behaviour
                sql = "SELECT * FROM " & IIf(BaseTableName > "", BaseTableName, origrs.Properties("Unique Table").Value)
                sql = sql & " WHERE id = " & origrs.Fields("id").Value
                rs_e = DataObj.GetUpdateableRecordset(sql, "") 'Old classic version

                ' The classic path closes the caller's recordset and edits a fresh single-row copy
                ' selected by id, so later steps must not rely on origrs staying open.
                origrs.Close()
                rs = rs_e
            Else
                ' This is the SQLCE behaviour
                rs_e = DataObj.GetUpdateableRecordsetForWholeTable(origrs.DataMember) 'This is better because filter below works with any table
                ' The SQLCE path loads the whole table and narrows it by a filter on id; origrs is
                ' left open.
                rs_e.Filter = " id = " & origrs.Fields("id").Value

                rs = rs_e
            End If

        Else
            rs = origrs
        End If

        For lngFieldIndex = 1 To Fields.Count
            If Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditComputed _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethReadOnly _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethLabel _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethButton _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethHidden _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethHeading _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethNoEdit _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.emReadOnly _
                And Not Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethButton Then

                BUpdated = True

                ' Bit of a kludge to handle folder location - should compare values to see if it needs an update
                If Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethFolderLocation Or Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethSelector Then
                    ' The file is only read into the blob when the new value differs from the
                    ' stored one, with nulls compared as empty strings.
                    If CStr(MapNull(rs.Fields(Fields(lngFieldIndex).Name), "")) <> CStr(MapNull(Fields(lngFieldIndex).Value, "")) Then
                        Call FileToBlob(CStr(Fields(lngFieldIndex).Value), rs.Fields(Fields(lngFieldIndex).Name), CInt(1024 * 1024))
                    End If

                Else
                    If Fields(lngFieldIndex).EditMethod = enumEditMethod.eEditMethLogic Then
                        Dim rsVit As Byte

                        rsVit = Fields(lngFieldIndex).Value

                        rs.Fields(Fields(lngFieldIndex).Name).Value = Fields(lngFieldIndex).Value

                    Else

                        ' A name starting with "ME." sets that property on the business object
                        ' itself, not a recordset column; "ME.Caption" sets property Caption.
                        If Left(Fields(lngFieldIndex).Name, 3) = "ME." Then
                            ' Manipluation of 'actual' business object?
                            CallByName(XCast.CastToRealType(Ibrowse), Mid(Fields(lngFieldIndex).Name, 4), CallType.Set, Fields(lngFieldIndex).Value) ' a mouthful
                        Else

                            rs.Fields(Fields(lngFieldIndex).Name).Value = Fields(lngFieldIndex).Value    'Really normal
                        End If

                    End If
                End If

            End If
        Next

        If BUpdated Then
            ' DIFF_DB_PROVIDERS
            rs.Update()
            If Not NoRequery Then rs.Requery()
        End If

        If UseDBTransaction Then
            DataObj.Connection().CommitTrans()
            ' Cleared once committed so that an error in the refresh or seek below does not try to
            ' roll back a finished transaction.
            bUseTrans = False
        End If

        If Not (DirectActionUpdate) Then
            If GData.IsConnectionForSQLCE Then '  Just put this in for the benefit of the delivery system (may experiement to get it to work for all)
                Ibrowse.Refresh()
            End If
            ' Moves the caller's view back to the edited row, since the update and requery can
            ' leave it elsewhere.
            Ibrowse.SSeek(OriginalID)
        End If

        Exit Sub

Err:
        ' Error details are saved before the rollback so that a failure during rollback cannot
        ' overwrite them before they are raised again.
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        If bUseTrans Then
            DataObj.Connection().RollbackTrans()
        End If
        PopError(CError.RaiseActions.eRaiseAndClear)

    End Sub

    ' Determine if we can update the name property on an object and still
    ' reference it to managed documents.
    Function IsObjectRenameable(ByRef oEdit As PLLIB.IBrowsable)

        Dim oXRepo As CXLentReport

        If TypeOf oEdit Is PLLIB.IEditable Then
            With DirectCast(oEdit, PLLIB.IEditable)
                ' Renameable only when the object is editable and its "name" field uses plain text
                ' editing.
                If IsInEditsCollection(.EditFields, "name") Then
                    If .EditFields("name").EditMethod = enumEditMethod.eEditMethText Then
                        IsObjectRenameable = True
                    Else
                        IsObjectRenameable = False
                    End If
                Else
                    IsObjectRenameable = False
                End If
            End With
        Else
            IsObjectRenameable = False
        End If

        ' A locked report is never renameable, except when IsSimplyAccounting is True.
        If Not IsSimplyAccounting() Then
            If TypeOf oEdit Is CXLentReport Then
                oXRepo = XCast.CastXReport(oEdit)
                If oXRepo.IsReportLocked Then
                    IsObjectRenameable = False
                End If
            End If
        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Function IsInEditsCollection(ByRef Cln As Collection, ByVal Name As String) As Boolean
        Return Cln.Contains(Name)
    End Function

    Public Function GetIDOfDropDownText(ByVal Value As String, ByVal DescArray As Object, ByVal IDArray As Object, Optional ByVal RaiesErrorOnFail As Boolean = True) As Integer
        Dim Index As Integer
        Index = CInt(FindFirst(DescArray, Value))

        ' Any index outside the ID array's bounds counts as not found. Without raising, this
        ' returns 0, and GetDescOfID returns Nothing.
        If Index >= LBound(IDArray) And Index <= UBound(IDArray) Then
            GetIDOfDropDownText = IDArray(Index)
        Else
            If RaiesErrorOnFail Then Err.Raise(vbObjectError, "", "Entry [" & Value & "] not found.")
        End If
    End Function
    Public Function GetDescOfID(ByVal Value As Object, ByVal DescArray As Object, ByVal IDArray As Object, Optional ByVal RaiesErrorOnFail As Boolean = True) As Object
        Dim Index As Integer
        Index = CInt(FindFirst(IDArray, Value))
        If Index >= LBound(IDArray) And Index <= UBound(IDArray) Then
            GetDescOfID = DescArray(Index)
        Else
            If RaiesErrorOnFail Then Err.Raise(vbObjectError, "", "Entry [" & Value & "] not found.")
        End If
    End Function

    ' Looks through a control array for a specific tag value
    Public Function FindControlIDByTag(ByRef Control As Object, ByVal TagValue As Object) As Integer
        Dim Cnt As Integer

        ' -1 means no control carries the tag; the first match wins.
        FindControlIDByTag = -1

        For Cnt = Control.LBound To Control.UBound
            If Control(Cnt).Tag = TagValue Then
                FindControlIDByTag = Cnt
                Exit For
            End If
        Next Cnt

    End Function

    ' Check all fields are not set to blank
    ' Throw an exception if not
    Public Sub AssertDisallowBlankFields(ByVal Fields As Collection, ByVal FieldNames As Object)
        Dim lngCnt As Integer
        ' A single name is taken as a one-element list.
        If Not IsArray(FieldNames) Then FieldNames = New Object() {FieldNames}
        For lngCnt = LBound(FieldNames) To UBound(FieldNames)
            ' Names absent from the collection are skipped. A value made only of spaces counts as
            ' blank.
            If IsInEditsCollection(Fields, FieldNames(lngCnt)) Then
                If Trim(Fields.Item(FieldNames(lngCnt)).Value) = "" Then
                    GLOB.AXLentAdmin.Errors("FIELD_CANNOT_BE_BLANK").RaiseMe(Fields(FieldNames(lngCnt)).Alias)
                End If
            End If
        Next lngCnt
    End Sub

    Public Function GetEditPropertyValueOrDefault(ByRef EditFields As Collection, ByVal Name As String, ByVal DefaultValue As Object) As Object
        If IsInEditsCollection(EditFields, Name) Then
            Return MapNull(EditFields(Name).Value, DefaultValue)
        Else
            Return DefaultValue
        End If
    End Function

    ' Utility procedure to add to an existing edit collection every field in the business
    ' object that is not currently
    Function FieldFactoyAll(ByRef clnEdits As Collection, ByRef oBrowse As PLLIB.IBrowsable, ByVal OnlyAddIfNotExists As Boolean, Optional ByVal Omit As Object = Nothing)
        Dim fld As ADODB.Field
        Dim bInSet As Boolean
        For Each fld In oBrowse.RawData.Fields
            With fld
                If Not IsIn(Omit, .Name) Then
                    ' bInSet stays False when OnlyAddIfNotExists is False. Every column is then
                    ' added, and a name already keyed in clnEdits makes Collection.Add raise.
                    If OnlyAddIfNotExists Then bInSet = IsInEditsCollection(clnEdits, .Name)
                    If Not bInSet Then
                        ' Each column becomes a plain text field using its column name as both
                        ' name and alias.
                        clnEdits.Add(Item:=FieldFactory(.Name, .Name, .Type, .DefinedSize, enumEditMethod.eEditMethText), Key:=.Name)
                    End If
                End If
            End With
        Next fld

    End Function

    Public Sub UpdateProperty(ByVal ObjectType As String, ByVal ObjectID As Integer, ByVal EditFieldNames As Object, ByVal NewValues As Object)
        Dim xBrowse As PLLIB.IBrowsable
        Dim xEdit As PLLIB.IEditable
        Dim Fields As Collection
        Dim NewFields As Collection
        Dim Field As PLLIB.Cfield

        Dim lngCnt As Integer

        xBrowse = XCast.XNewObject(ObjectType)
        xEdit = DirectCast(xBrowse, PLLIB.IEditable)
        xBrowse.Refresh()
        xBrowse.SSeek(ObjectID)

        ' Construct new editable fields with named values
        Fields = xEdit.EditFields
        NewFields = New Collection
        ' EditFieldNames and NewValues are read at the same index, so they must share bounds. Only
        ' these fields are passed to Update.
        For lngCnt = LBound(EditFieldNames) To UBound(EditFieldNames)
            ' Get the current value first (then changing it directly)
            NewFields.Add(Item:=Fields(EditFieldNames(lngCnt)), Key:=CStr(EditFieldNames(lngCnt)))
            NewFields(EditFieldNames(lngCnt)).Value = NewValues(lngCnt)
        Next lngCnt
        xEdit.Update(NewFields)


        Fields = Nothing : NewFields = Nothing : xBrowse = Nothing : xEdit = Nothing
    End Sub

    ' Protect from error when this is not registers (ie not installed).
    Public Function TryGetObject(ByVal CLASSID As String, Optional ByVal RaiseErrorIfCant As Boolean = True, Optional ByVal GLOB_ERROR_TO_THROW_CODE As String = "CANT_GET_OBJECT") As Object
        On Error Resume Next
        ' When creation fails and RaiseErrorIfCant is False, this returns Nothing.
        TryGetObject = CreateObject(CLASSID)
        If Err.Number Then
            Dim SRCE As String
            SRCE = Err.Description
            On Error GoTo 0
            If RaiseErrorIfCant Then
                If GLOB_ERROR_TO_THROW_CODE > "" Then
                    GLOB.AXLentAdmin.Errors(GLOB_ERROR_TO_THROW_CODE).RaiseMe(New Object() {CLASSID, SRCE})
                Else
                    GLOB.AXLentAdmin.Errors(GLOB_ERROR_TO_THROW_CODE).RaiseMe(New Object() {CLASSID, SRCE})
                End If
            End If
        End If

    End Function

    Public Function IsCompatableDLLVersion(ByRef DLLObject As Object, ByVal DLLName As String, Optional ByVal ThrowErrorIfNot As Boolean = False) As Boolean
        Dim InstallPath As String
        Dim ACtualVersion As String
        Dim RequiredVersion As String

        On Error Resume Next

        InstallPath = DLLObject.InstallPath

        ' Publish Object doesn't exist for licenseing. Just pass.
        Err.Clear()
        ' Errors are ignored here so an object without InstallPath or DLLVersion leaves the string
        ' empty. An empty version then counts as older than any non-empty requirement.
        ACtualVersion = DLLObject.DLLVersion
        If Err.Number > 0 Then
            On Error GoTo 0
        Else
            On Error GoTo 0
        End If

        If IsEvdaviaAuditorProduct() Then
            RequiredVersion = GetCompatableAuditorDLLVersions(DLLName)
        Else
            RequiredVersion = GetCompatableDLLVersion(DLLName)
        End If

        ' When ThrowErrorIfNot is True this raises instead of returning False; the message shows
        ' "UNKNOWN" for an empty version.
        If VersionLessThan(ACtualVersion, RequiredVersion) Then
            If ThrowErrorIfNot Then
                If InstallPath > "" Then
                    ' This is an exception! For developers only!
                    GLOB.AXLentAdmin.Errors("OLD_DLL_VERSION_PATH_KNOWN").RaiseMe(New Object() {DLLName, RequiredVersion, IIf(ACtualVersion = "", "UNKNOWN", ACtualVersion), InstallPath})
                Else
                    GLOB.AXLentAdmin.Errors("OLD_DLL_VERSION").RaiseMe(New Object() {DLLName, RequiredVersion, IIf(ACtualVersion = "", "UNKNOWN", ACtualVersion)})
                End If
            Else
                IsCompatableDLLVersion = False
            End If
        Else
            IsCompatableDLLVersion = True
        End If
    End Function
    Public Sub AssertIsCompatableDLLVersion(ByRef DLLObject As Object, ByVal DLLName As String)
        IsCompatableDLLVersion(DLLObject, DLLName, True)
    End Sub

    Private Function GetCompatableDLLVersion(ByVal DLLName As String) As String
        DLLName = Replace(DLLName, ".DLL", "")

        Select Case UCase(DLLName)

            Case "PLPLUGD"
                GetCompatableDLLVersion = CURR_DLL_SUPPORT_MIN

            ' This label evaluates to "GALVALIO".
            Case Replace("GALVALIO.DLL", ".DLL", "")
                GetCompatableDLLVersion = CURR_DLL_SUPPORT_MIN

            ' The only DLL with a minimum above CURR_DLL_SUPPORT_MIN; every other name, known or
            ' not, gets that constant.
            Case "PLBIUPDATESDK"
                GetCompatableDLLVersion = "6.7.331"

            Case Else
                GetCompatableDLLVersion = CURR_DLL_SUPPORT_MIN
        End Select
    End Function


    Public Function GetBrowsableDerivedFieldValue(ByRef objBrowse As Object, ByVal DerivedFieldName As String, ByVal IgnoreErrors As Boolean) As Object

        If IgnoreErrors Then
            On Error Resume Next
            GetBrowsableDerivedFieldValue = CallByName(objBrowse, DerivedFieldName, VbGet)
            If Err.Number Then
                ' The error text is returned as the value, prefixed "ERR: ", so callers see it as
                ' data rather than a raised error.
                GetBrowsableDerivedFieldValue = "ERR: " & Err.Description
            End If
        Else
            GetBrowsableDerivedFieldValue = CallByName(objBrowse, DerivedFieldName, VbGet)
        End If

    End Function

    Private Function VersionGreaterThanOrEqualTo(ByVal LHS As String, ByVal RHS As String) As Boolean
        ' If two empties
        If LHS = "" And RHS = "" Then Return True
        ' If an empty and a value
        If LHS = "" Then Return False
        If RHS = "" Then Return True

        Dim lhsParts As Object, rhsParts As Object
        Dim i As Integer

        lhsParts = Split(LHS, ".")

        rhsParts = Split(RHS, ".")

        For i = LBound(lhsParts) To UBound(lhsParts)
            lhsParts(i) = CInt(lhsParts(i))
        Next i

        For i = LBound(rhsParts) To UBound(rhsParts)
            rhsParts(i) = CInt(rhsParts(i))
        Next i

        If CInt(lhsParts(0)) > CInt(rhsParts(0)) Then
            Return True
        ElseIf CInt(lhsParts(0)) < CInt(rhsParts(0)) Then
            Return False
        Else ' Equal try the block number
            If CInt(lhsParts(1)) > CInt(rhsParts(1)) Then
                Return True
            ElseIf CInt(lhsParts(1)) < CInt(rhsParts(1)) Then
                Return False
            Else
                If CInt(lhsParts(2)) > CInt(rhsParts(2)) Then '  We don't care about the build
                    Return True
                ElseIf CInt(lhsParts(2)) < CInt(rhsParts(2)) Then
                    Return False
                Else
                    Return True
                End If

            End If
        End If
    End Function

    ' Single method to determine if an LHS version is less that (required) than the RHS
    Public Function VersionLessThan(ByVal LHS As String, ByVal RHS As String) As Boolean
        Return Not (VersionGreaterThanOrEqualTo(LHS, RHS))

    End Function

    ' Utility function to provide a better way for a business object to supply a code for templates etc
    Public Function GetObjectTypeCode(ByRef oBrowse As PLLIB.IBrowsable) As String
        Const TYPE_CODE_PREFIX As String = "CXLENT"
        ' The prefix is removed ignoring case, then the result is upper-cased; "CXLentReport"
        ' gives "REPORT".
        Return UCase(Replace(TypeName(oBrowse), TYPE_CODE_PREFIX, "", 1, -1, CompareMethod.Text))
    End Function

End Module
