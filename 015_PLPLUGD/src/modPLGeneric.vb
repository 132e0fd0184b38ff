' Handles the generic admin callbacks for security entities: logins, roles, role assignments, OCD
' and FCD definitions, and OCE and FCE entries. GenericAddChildren_UserAdd dispatches on the child
' type key to the UserAdd helpers. Each helper gathers choices through UserSelectGenericObj or
' UserSelectMultiple dialogs and saves every new row through CreateGenericChild. A helper returns
' the new ID, an array of IDs, or False when the user backs out. GenericMethodIDeletable sends
' deletes either to transactional routines that remove dependent rows before the parent row, or to
' DeleteIBrowsableAndChildren. The module also shares the global GData connection, the GLOB error
' tables and the UI console handle and mouse position used to place every dialog.
Option Explicit On
Imports PLLIB
Imports ADOR
Imports ADODB
Imports ADOX
Imports VB = Microsoft.VisualBasic
Imports System.Windows

Module modPLGeneric
    
#Region "Event Handlers"
    ''' <summary>
    ''' The Select has only a Case Else, so any entity code ends in a raised error that quotes the
    ''' code in brackets, and no edit fields are ever added to the collection.
    ''' </summary>
    Public Function GetEditFieldsCollection(ByVal EntityCode As String, ByRef Browse As IBrowsable) As Collection
        GetEditFieldsCollection = New Collection
        With GetEditFieldsCollection
            Select Case EntityCode
                Case Else
                    Err.Raise(vbObjectError, "", "Unsupported Generic Entity requested [" & EntityCode & "]")
            End Select
        End With

    End Function
    ''' <summary>
    ''' Like GetEditFieldsCollection, the Select has only a Case Else, so every entity code raises
    ''' before any SQL is built.
    ''' </summary>
    Public Function GetGenericObjectRefreshSQL(ByVal EntityCode As String, Optional ByVal ParentID As Integer = -1, Optional ByVal ParentFieldName As String = "") As String
        Select Case EntityCode
            Case Else
                Err.Raise(vbObjectError, "", "Unsupported Entity requested")
        End Select
        If ParentID <> -1 And ParentFieldName > "" Then
        End If
    End Function

    ''' <summary>
    ''' Maps a child type and parent type pair to the column that links child rows to that parent.
    ''' For example, RoleAssignment under Login gives accesor_id, the same column
    ''' UserAddRoleAssignment fills with the parent ID. OCE and FCE under PLRoleChild give role_id,
    ''' which is what UserAddOCEMulti and UserAddFCEMulti write. Pairs not listed get an empty
    ''' string.
    ''' </summary>
    Public Function GetGenericParentKeyField(ByVal EntityCode As String, ByVal ParentEntityCode As String) As String
        If EntityCode = "RoleAssignment" And ParentEntityCode = "Role" Then
            GetGenericParentKeyField = "role_id"
        ElseIf EntityCode = "RoleAssignment" And ParentEntityCode = "Login" Then
            GetGenericParentKeyField = "accesor_id"
        ElseIf EntityCode = "RoleAssignment" And ParentEntityCode = "" Then
            GetGenericParentKeyField = ""
        ElseIf EntityCode = "Role" And ParentEntityCode = "Login" Then
        ElseIf EntityCode = "OCE" And ParentEntityCode = "PLRoleChild" Then
            GetGenericParentKeyField = "role_id"
        ElseIf EntityCode = "FCE" And ParentEntityCode = "PLRoleChild" Then
            GetGenericParentKeyField = "role_id"
        Else
            GetGenericParentKeyField = ""
        End If
    End Function

    ''' <summary>
    ''' Adds one row of type ChildTypeKey and returns the value of its ID column. A PLGenericChild
    ''' is set up for the type and refreshed to get its recordset, then a row is appended with Name
    ''' plus any extra fields and saved. ExtraFieldList and ExtraFieldVals are read as parallel
    ''' arrays indexed the same way. When ExtraFieldList is not an array, only Name is set.
    ''' </summary>
    Function CreateGenericChild(ByRef oIxsaNixRoot As PLLIB.IBrowsable, ByVal Name As String, ByVal ChildTypeKey As String, Optional ByVal ExtraFieldList As Object = Nothing, Optional ByVal ExtraFieldVals As Object = Nothing) As Integer
        Dim oNewChild As New PLGenericChild
        oNewChild.GenericInstantiate("", ChildTypeKey, ChildTypeKey, "", "", "")

        With CType(oNewChild, IBrowsable)
            ' Refresh has to run before RawData is read, because it is what fills the recordset
            ' that then receives AddNew.
            .Refresh()
            Dim oAr As ADOR.Recordset = .RawData
            oAr.AddNew()
            oAr("Name").Value = Name
            Dim iNext As Integer
            If IsArray(ExtraFieldList) Then
                For iNext = LBound(ExtraFieldList) To UBound(ExtraFieldList)
                    ' Each field name is looked up on the recordset, and its value comes from the
                    ' same index of ExtraFieldVals. A value array with fewer entries than the
                    ' field list therefore fails partway through.
                    oAr(ExtraFieldList(iNext)).Value = ExtraFieldVals(iNext)
                Next iNext
            End If
            oAr.Update()

            ' ID is read only after Update, once the new row has been saved through the recordset.
            CreateGenericChild = oAr("ID").Value
            oAr = Nothing
            oNewChild = Nothing
        End With
    End Function

    ''' <summary>
    ''' No custom methods are defined: any code reaches Case Else and raises an error naming it.
    ''' </summary>
    Public Sub GenericCustomMethod(ByVal Code As String, ByRef oBrowse As IBrowsable)

        Select Case Code
            Case Else
                Err.Raise(vbObjectError, "modPLGeneric.GenericCustomMethod", "Unsupported Custom Method " & Code & ".")
        End Select

    End Sub

    ''' <summary>
    ''' Returns Nothing for every object type key.
    ''' </summary>
    Public Function GenericMethodCallList(ByVal ObjectTypeKey As String)
        Select Case ObjectTypeKey

            Case Else
                GenericMethodCallList = Nothing
        End Select
    End Function
    ''' <summary>
    ''' Returns Nothing for every object type key, the same as GenericMethodCallList.
    ''' </summary>
    Public Function GenericMethodCallListdesc(ByVal ObjectTypeKey As String)
        Select Case ObjectTypeKey
            Case Else
                GenericMethodCallListdesc = Nothing
        End Select
    End Function

    ''' <summary>
    ''' Only the eleven listed type keys can be deleted; any other key raises CANT_DELETE with the
    ''' type key as its argument. Role, Login and every OCD and FCD variant go to the cascading
    ''' delete routines in this module. RoleAssignment, OCE and FCE have no case of their own and
    ''' fall to DeleteIBrowsableAndChildren, so "OCE" passes the list check and takes Case Else.
    ''' </summary>
    Public Sub GenericMethodIDeletable(ByRef oBrowse As IBrowsable)
        If IsIn(New Object() {"Login", "Role", "RoleAssignment", "OCD", "OCD_P", "OCD_R", "OCE", "FCD", "FCD_P", "FCD_R", "FCE"}, oBrowse.TypeKEY) Then
            Select Case oBrowse.TypeKEY
                Case "Role"
                    ' A role whose extra_1 field is 1 is refused with CANT_DELETE and the text
                    ' "System Defined Role" instead of being deleted.
                    If Not IsReadOnlyRole(oBrowse) Then
                        DeleteRole(oBrowse.ID)
                    Else
                        GLOB.PLGeneric.Errors("CANT_DELETE").RaiseMe(New Object() {"System Defined Role"})
                    End If
                Case "Login"
                    DeleteLogin(oBrowse.ID)
                Case "FCD", "FCD_P", "FCD_R"
                    DeleteFCD(oBrowse.ID)
                Case "OCD", "OCD_P", "OCD_R"
                    DeleteOCD(oBrowse.ID)
                Case Else
                    DeleteIBrowsableAndChildren(oBrowse, Nothing)
            End Select
        Else
            GLOB.PLGeneric.Errors("CANT_DELETE").RaiseMe(New Object() {oBrowse.TypeKEY})
        End If
    End Sub

    ''' <summary>
    ''' Each OCD or FCD key picks a restriction: the plain and _P keys add with Grant, and the _R
    ''' keys add with Revoke. The helpers return a new ID, an array of IDs, or False on cancel. A
    ''' key not listed here returns Nothing.
    ''' </summary>
    Function GenericAddChildren_UserAdd(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Select Case ChildTypeKey
            Case "Login" 'Add Accessor
                GenericAddChildren_UserAdd = UserAddLogin(ParentObject, ChildTypeKey, ChildTypeName)
            Case "Role" 'Add Role
                GenericAddChildren_UserAdd = UserAddRole(ParentObject, ChildTypeKey, ChildTypeName)
            Case "RoleAssignment" 'Add RoleAssignment
                GenericAddChildren_UserAdd = UserAddRoleAssignment(ParentObject, ChildTypeKey, ChildTypeName)
            Case "OCD", "OCD_P"
                GenericAddChildren_UserAdd = UserAddOCD(ParentObject, ChildTypeKey, ChildTypeName, eRestrictiveStatus.Grant)
            Case "OCD_R"
                GenericAddChildren_UserAdd = UserAddOCD(ParentObject, ChildTypeKey, ChildTypeName, eRestrictiveStatus.Revoke)
            Case "OCE" 'Add OCE
                GenericAddChildren_UserAdd = UserAddOCEMulti(ParentObject, ChildTypeKey, ChildTypeName)
            Case "FCD", "FCD_P"
                GenericAddChildren_UserAdd = UserAddFCD(ParentObject, ChildTypeKey, ChildTypeName, eRestrictiveStatus.Grant)
            Case "FCD_R"
                GenericAddChildren_UserAdd = UserAddFCD(ParentObject, ChildTypeKey, ChildTypeName, eRestrictiveStatus.Revoke)
            Case "FCE" 'Add FCE
                GenericAddChildren_UserAdd = UserAddFCEMulti(ParentObject, ChildTypeKey, ChildTypeName)
        End Select

    End Function

    ''' <summary>
    ''' Gives the confirmation text shown before a delete. The Role, OCD and FCD messages describe
    ''' the same dependent rows that DeleteRole, DeleteOCD and DeleteFCD remove. The other listed
    ''' keys get an empty string, and unlisted keys return Nothing.
    ''' </summary>
    Public Function GetGenericObjectDeleteMsg(ByVal TypeKey As String) As String

        Select Case TypeKey
            Case "Login"
                GetGenericObjectDeleteMsg = ""
            Case "Role"
                GetGenericObjectDeleteMsg = "Deleting a role will also delete all corresponding role assignments, OCEs and FCEs. Are you sure you want to continue?"
            Case "RoleAssignment"
                GetGenericObjectDeleteMsg = ""
            Case "OCD_P", "OCD_R", "OCD"
                GetGenericObjectDeleteMsg = "Deleting a OCD will also delete all corresponding OCEs. Are you sure you want to continue?"
            Case "OCE"
                GetGenericObjectDeleteMsg = ""
            Case "FCD_P", "FCD_R", "FCD"
                GetGenericObjectDeleteMsg = "Deleting a FCD will also delete all corresponding FCEs. Are you sure you want to continue?"
            Case "FCE"
                GetGenericObjectDeleteMsg = ""
        End Select

    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' Lets the user pick one row of type TypeName_Renamed and returns its ID. It returns -1 when
    ''' the type has no rows or the dialog returns no array. When ExtrFields is an array, the dialog
    ''' runs in eSelectExtra mode with those field names; otherwise it runs in eSingle mode.
    ''' </summary>
    Public Function UserSelectGenericObj(ByVal TypeName_Renamed As String, ByVal Prompt As String, Optional ByVal AppendToSQL As String = "", Optional ByVal ExtrFields As Object = Nothing, Optional ByVal CustomFormSize As Object = Nothing)
        Dim oXLBrowse As New PLGenericChild
        Dim oBrowse As IBrowsable
        oXLBrowse.GenericInstantiate(TypeName_Renamed, TypeName_Renamed, TypeName_Renamed, "", "", "")

        ' AppendToSQL goes after a line break at the end of the type's base SQL, so it must be a
        ' clause that can follow that SQL, such as the "WHERE id NOT IN (...)" filters the role
        ' helpers pass.
        If AppendToSQL > "" Then oXLBrowse.SQL = oXLBrowse.SQL & vbCrLf & AppendToSQL
        oBrowse = oXLBrowse
        oBrowse.Refresh()
        ' The sort is set on the recordset before the dialog opens so the list appears ordered by
        ' name.
        oBrowse.RawData.Sort = "name"
        ' An empty result shows a message and returns -1 without opening the selection dialog.
        If oBrowse.NoData Then
            MsgBox(GLOB.AXLentAdmin.GetLabel("NO_SELECTION_DATA", TypeName_Renamed), MsgBoxStyle.Information, "No Items for Selection")
            UserSelectGenericObj = -1
        Else
            Dim vRet As Object = UserSelectMultiple(oBrowse, True, IIf(IsArray(ExtrFields), enumSelectMode.eSelectExtra, enumSelectMode.eSingle), Prompt, ExtrFields, Nothing, Nothing, UIConsoleHWND, "", CustomFormSize, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
            If IsArray(vRet) Then
                ' Only the first element of the returned array is taken as the chosen ID.
                UserSelectGenericObj = vRet(LBound(vRet))
            Else
                UserSelectGenericObj = -1
            End If
        End If
        oBrowse = Nothing
        oXLBrowse = Nothing

    End Function

    ''' <summary>
    ''' Multi-select counterpart of UserSelectGenericObj. The dialog's result is passed back
    ''' unchanged, and Nothing is returned when there are no rows. Callers tell a real selection
    ''' apart by testing IsArray.
    ''' </summary>
    Public Function UserSelectGenericObjMulti(ByVal TypeName_Renamed As String, ByVal Prompt As String, Optional ByVal AppendToSQL As String = "", Optional ByVal ExtrFields As Object = Nothing, Optional ByVal CustomFormSize As Object = Nothing)
        Dim oXLBrowse As New PLGenericChild
        Dim oBrowse As IBrowsable
        oXLBrowse.GenericInstantiate(TypeName_Renamed, TypeName_Renamed, TypeName_Renamed, "", "", "")

        If AppendToSQL > "" Then oXLBrowse.SQL = oXLBrowse.SQL & vbCrLf & AppendToSQL
        oBrowse = oXLBrowse
        oBrowse.Refresh()
        oBrowse.RawData.Sort = "name"
        If oBrowse.NoData Then
            MsgBox(GLOB.AXLentAdmin.GetLabel("NO_SELECTION_DATA", TypeName_Renamed), MsgBoxStyle.Information, "No Items for Selection")
            UserSelectGenericObjMulti = Nothing
        Else
            UserSelectGenericObjMulti = UserSelectMultiple(oBrowse, True, IIf(IsArray(ExtrFields), enumSelectMode.eSelectMultipleExtra, enumSelectMode.eMultiple), Prompt, ExtrFields, Nothing, Nothing, UIConsoleHWND, "", CustomFormSize, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        End If
        oBrowse = Nothing
        oXLBrowse = Nothing

    End Function
    ''' <summary>
    ''' Creates OCD rows in three dialog steps. The user picks a securable object type, then one
    ''' object of that type, then one or more functions. One row is written per function with
    ''' object_type_id, object_id, function_id and restrictive. The return is the array of new IDs,
    ''' or False when the object or function step yields nothing.
    ''' </summary>
    Private Function UserAddOCD(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String, ByVal eRestrictType As eRestrictiveStatus)
        Dim oSelType As IBrowsable
        ' Arrays1DToIBrowsable turns the parallel ID and description arrays into a browse with id
        ' and name columns. This lets the type list use the same selection dialog as table data.
        oSelType = Arrays1DToIBrowsable(New Object() {GetSecurableObjectTypeIDs(True), GetSecurableObjectTypeDescs(True)}, New Object() {"id", "name"})
        oSelType.RawData.Sort = "name"
        Dim iNext As Integer
        Dim varType As Object
        Dim vRet As Object = UserSelectMultiple(oSelType, True, enumSelectMode.eSingle, "Select Object Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {3000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        Dim sType As String
        oSelType = Nothing
        If IsArray(vRet) Then
            varType = vRet(LBound(vRet))
        Else
            ' -1 is the no-selection value, matching what UserSelectGenericObj returns.
            varType = -1
        End If
        If varType <> -1 Then
            ' The chosen type's description becomes sType, and sType is then used as the type key
            ' for UserSelectGenericObj. The object list therefore comes from the entity whose type
            ' key equals that description.
            sType = GetDescOfID(varType, GetSecurableObjectTypeDescs(False), GetSecurableObjectTypeIDs(False), True)

            Dim aVal = UserSelectGenericObj(sType, "Select " & sType, , New Object() {"Id"}, New Object() {5000, 3000, 3500, 500})
            If aVal <> -1 Then
                Dim oSubSet As IBrowsable
                oSubSet = Arrays1DToIBrowsable(New Object() {GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), GetFuncTypeDescs(CType(varType, eMetaDataObjectType))}, New Object() {"id", "name"})
                ' Functions are listed by id here, while UserAddOCDSingle lists them by name.
                oSubSet.RawData.Sort = "id"
                'Get Function Text, once selected.
                vRet = UserSelectMultiple(oSubSet, True, enumSelectMode.eMultiple, "Select Function Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {4000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
                Dim aFunc As Object
                Dim aObjID As Object
                Dim sPromptName As String
                Dim vNewChild As Object
                Dim aFuncVals As Object
                oSubSet = Nothing
                If IsArray(vRet) Then
                    For iNext = LBound(vRet) To UBound(vRet)
                        ' The result array grows by one slot per function. The first pass runs
                        ' ReDim aFuncVals(1), which creates slots 0 and 1, and each new ID goes
                        ' into the last slot. With two functions chosen, the IDs end up in slots 1
                        ' and 2 and slot 0 stays empty.
                        If IsArray(aFuncVals) Then
                            ReDim Preserve aFuncVals(UBound(aFuncVals) + 1)
                        Else
                            ReDim aFuncVals(1)
                        End If
                        aFunc = GetDescOfID(vRet(iNext), GetFuncTypeDescs(CType(varType, eMetaDataObjectType)), GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), True)
                        ' The object's display name is looked up so the row name can show both its
                        ' id and its name.
                        aObjID = GetEntityName(CStr(GetMetaDataEntityName(CType(varType, eMetaDataObjectType))), CInt(aVal))
                        ' With sType "Widget", object 12 named "North", Revoke and function "Run",
                        ' the name becomes "Widget ID [12] - [North] : Deny Run". With Grant it
                        ' would read "Allow Run".
                        sPromptName = sType & " ID [" & aVal & "] - [" & aObjID & "]" & " : " & IIf(eRestrictType = eRestrictiveStatus.Revoke, "Deny ", "Allow ") & aFunc
                        ' restrictive stores the Grant or Revoke value chosen by
                        ' GenericAddChildren_UserAdd from the type key.
                        vNewChild = CreateGenericChild(ParentObject, sPromptName, ChildTypeKey, New Object() {"object_type_id", "object_id", "function_id", "restrictive"}, New Object() {varType, aVal, vRet(iNext), eRestrictType})
                        aFuncVals(UBound(aFuncVals)) = vNewChild

                    Next iNext
                    UserAddOCD = aFuncVals
                Else
                    UserAddOCD = False
                End If
            Else
                UserAddOCD = False
            End If
        End If

    End Function

    ''' <summary>
    ''' Same flow as UserAddOCD, but only one function can be picked and a single new ID is returned
    ''' instead of an array. The function list is sorted by name.
    ''' </summary>
    Private Function UserAddOCDSingle(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String, ByVal eRestrictType As eRestrictiveStatus)
        Dim oSelType As IBrowsable
        oSelType = Arrays1DToIBrowsable(New Object() {GetSecurableObjectTypeIDs(True), GetSecurableObjectTypeDescs(True)}, New Object() {"id", "name"})
        oSelType.RawData.Sort = "name"
        Dim vRet As Object = UserSelectMultiple(oSelType, True, enumSelectMode.eSingle, "Select Object Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {3000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        Dim varType As Object
        Dim sType As String
        oSelType = Nothing
        If IsArray(vRet) Then
            varType = vRet(LBound(vRet))
        Else
            varType = -1
        End If
        If varType <> -1 Then
            sType = GetDescOfID(varType, GetSecurableObjectTypeDescs(False), GetSecurableObjectTypeIDs(False), True)

            Dim aVal = UserSelectGenericObj(sType, "Select " & sType, , New Object() {"Id"}, New Object() {5000, 3000, 3500, 500})
            If aVal <> -1 Then
                Dim oSubSet As IBrowsable
                oSubSet = Arrays1DToIBrowsable(New Object() {GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), GetFuncTypeDescs(CType(varType, eMetaDataObjectType))}, New Object() {"id", "name"})
                oSubSet.RawData.Sort = "name"
                'Get Function Text, once selected.
                vRet = UserSelectMultiple(oSubSet, True, enumSelectMode.eSingle, "Select Function Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {3000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
                Dim aFunc As Object
                Dim aObjID As Object
                Dim sPromptName As String
                Dim vNewChild As Object
                oSubSet = Nothing
                If IsArray(vRet) Then
                    vRet = vRet(LBound(vRet))
                Else
                    vRet = -1
                End If
                ' -1 here means the function dialog returned no array, and the result is False.
                If vRet <> -1 Then
                    aFunc = GetDescOfID(vRet, GetFuncTypeDescs(CType(varType, eMetaDataObjectType)), GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), True)
                    aObjID = GetEntityName(CStr(GetMetaDataEntityName(CType(varType, eMetaDataObjectType))), CInt(aVal))
                    sPromptName = sType & " ID [" & aVal & "] - [" & aObjID & "]" & " : " & IIf(eRestrictType = eRestrictiveStatus.Revoke, "Deny ", "Allow ") & aFunc
                    vNewChild = CreateGenericChild(ParentObject, sPromptName, ChildTypeKey, New Object() {"object_type_id", "object_id", "function_id", "restrictive"}, New Object() {varType, aVal, vRet, eRestrictType})

                    UserAddOCDSingle = vNewChild

                Else
                    UserAddOCDSingle = False
                End If
            Else
                UserAddOCDSingle = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Creates FCD rows, which tie functions to a whole object type rather than one object, so
    ''' there is no object-picking step. The type list is built with False where UserAddOCD passes
    ''' True. Each chosen function yields one row, and the new IDs are collected as in UserAddOCD.
    ''' </summary>
    Private Function UserAddFCD(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String, ByVal eRestrictType As eRestrictiveStatus)
        Dim oSelType As IBrowsable
        oSelType = Arrays1DToIBrowsable(New Object() {GetSecurableObjectTypeIDs(False), GetSecurableObjectTypeDescs(False)}, New Object() {"id", "name"})
        oSelType.RawData.Sort = "name"
        Dim iNext As Integer
        Dim varType As Object
        Dim vRet As Object = UserSelectMultiple(oSelType, True, enumSelectMode.eSingle, "Select Object Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {3000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        Dim sType As String
        oSelType = Nothing

        If IsArray(vRet) Then
            varType = vRet(LBound(vRet))
        Else
            varType = -1
        End If

        If varType <> -1 Then
            sType = GetDescOfID(varType, GetSecurableObjectTypeDescs(False), GetSecurableObjectTypeIDs(False), True)
            ' Root and AdminRoot keep their description unchanged, while every other type is made
            ' plural by MapName before it goes into the row name.
            If varType = eMetaDataObjectType.Root Or varType = eMetaDataObjectType.AdminRoot Then
            Else
                sType = MapName(sType)
            End If
            Dim oSubSet As IBrowsable
            oSubSet = Arrays1DToIBrowsable(New Object() {GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), GetFuncTypeDescs(CType(varType, eMetaDataObjectType))}, New Object() {"id", "name"})
            oSubSet.RawData.Sort = "id"
            'Get Function Text, once selected.
            vRet = UserSelectMultiple(oSubSet, True, enumSelectMode.eMultiple, "Select Function Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {4000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
            Dim aFunc As Object
            Dim sPromptName As String
            Dim vNewChild As Object
            Dim aFuncVals As Object
            oSubSet = Nothing
            If IsArray(vRet) Then
                For iNext = LBound(vRet) To UBound(vRet)
                    If IsArray(aFuncVals) Then
                        ReDim Preserve aFuncVals(UBound(aFuncVals) + 1)
                    Else
                        ReDim aFuncVals(1)
                    End If
                    aFunc = GetDescOfID(vRet(iNext), GetFuncTypeDescs(CType(varType, eMetaDataObjectType)), GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), True)
                    ' For type "Widget" granted function "Run", the name becomes "Widgets : Allow
                    ' Run".
                    sPromptName = sType & " : " & IIf(eRestrictType = eRestrictiveStatus.Revoke, "Deny ", "Allow ") & aFunc
                    ' No object_id is written, unlike the OCD rows.
                    vNewChild = CreateGenericChild(ParentObject, sPromptName, ChildTypeKey, New Object() {"object_type_id", "function_id", "restrictive"}, New Object() {varType, vRet(iNext), eRestrictType})
                    aFuncVals(UBound(aFuncVals)) = vNewChild
                Next iNext
                UserAddFCD = aFuncVals
            Else
                UserAddFCD = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Single-function version of UserAddFCD that returns one new ID or False. It makes the name
    ''' plural by appending "s" for every type except Root, instead of calling MapName.
    ''' </summary>
    Private Function UserAddFCDSingle(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String, ByVal eRestrictType As eRestrictiveStatus)
        Dim oSelType As IBrowsable
        oSelType = Arrays1DToIBrowsable(New Object() {GetSecurableObjectTypeIDs(False), GetSecurableObjectTypeDescs(False)}, New Object() {"id", "name"})
        oSelType.RawData.Sort = "name"
        Dim vRet As Object = UserSelectMultiple(oSelType, True, enumSelectMode.eSingle, "Select Object Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {3000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        Dim varType As Object
        Dim sType As String
        oSelType = Nothing

        If IsArray(vRet) Then
            varType = vRet(LBound(vRet))
        Else
            varType = -1
        End If

        If varType <> -1 Then
            sType = GetDescOfID(varType, GetSecurableObjectTypeDescs(False), GetSecurableObjectTypeIDs(False), True)
            Dim oSubSet As IBrowsable
            oSubSet = Arrays1DToIBrowsable(New Object() {GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), GetFuncTypeDescs(CType(varType, eMetaDataObjectType))}, New Object() {"id", "name"})
            oSubSet.RawData.Sort = "name"
            'Get Function Text, once selected.
            vRet = UserSelectMultiple(oSubSet, True, enumSelectMode.eSingle, "Select Function Type", Nothing, Nothing, Nothing, UIConsoleHWND, "", New Object() {3000, 1500}, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
            Dim aFunc As Object
            Dim sPromptName As String
            Dim vNewChild As Object
            oSubSet = Nothing
            If IsArray(vRet) Then
                vRet = vRet(LBound(vRet))
            Else
                vRet = -1
            End If
            If vRet <> -1 Then
                aFunc = GetDescOfID(vRet, GetFuncTypeDescs(CType(varType, eMetaDataObjectType)), GetFuncTypeIDs(CType(varType, eMetaDataObjectType)), True)
                ' For type "Widget" revoked function "Run", this gives "Widgets : Deny Run"; for
                ' Root the description is used with no "s".
                sPromptName = sType & IIf(varType = eMetaDataObjectType.Root, "", "s") & " : " & IIf(eRestrictType = eRestrictiveStatus.Revoke, "Deny ", "Allow ") & aFunc
                vNewChild = CreateGenericChild(ParentObject, sPromptName, ChildTypeKey, New Object() {"object_type_id", "function_id", "restrictive"}, New Object() {varType, vRet, eRestrictType})

                UserAddFCDSingle = vNewChild

            Else
                UserAddFCDSingle = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Links a role to the parent login. The parent's ID is written to accesor_id and the chosen
    ''' role to role_id, and the row is named after the role. It returns the new ID, or False when
    ''' no role is chosen.
    ''' </summary>
    Private Function UserAddRoleAssignment(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Dim vParentID As Object = ParentObject.ID
        ' The subquery removes roles that already have a role_assign row for this login, so the
        ' dialog only lists roles not yet assigned. CInt turns the parent ID into a number before
        ' it is joined into the SQL text.
        Dim aChoice As Object = UserSelectGenericObj("Role", "Select Role", "WHERE id NOT IN (SELECT role_id FROM role_assign WHERE accesor_id = " & CInt(vParentID) & ")")

        If aChoice <> -1 Then
            Dim sObjectName As Object = GetRoleName(aChoice)
            Dim vNewChild As Object = CreateGenericChild(ParentObject, sObjectName, ChildTypeKey, New Object() {"accesor_id", "role_id"}, New Object() {vParentID, aChoice})
            UserAddRoleAssignment = vNewChild
        Else
            UserAddRoleAssignment = False
        End If
    End Function
    ''' <summary>
    ''' Asks for an OCD and then a role, and creates one row with acl_id and role_id. It returns the
    ''' new ID, or False if either dialog yields -1.
    ''' </summary>
    Private Function UserAddOCE(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Dim aChoice = UserSelectGenericObj("OCD", "Select OCD")
        If aChoice <> -1 Then
            Dim aRoleChoice = UserSelectGenericObj("Role", "Select Role")
            If aRoleChoice <> -1 Then
                Dim sObjectName As Object = GetRoleName(aRoleChoice)
                Dim sOCDName As Object = GetOCDName(aChoice)
                Dim sPromptName As Object = "Role [" & sObjectName & "] : FCD [" & sOCDName & "]"
                Dim vNewChild As Object = CreateGenericChild(ParentObject, sPromptName, ChildTypeKey, New Object() {"acl_id", "role_id"}, New Object() {aChoice, aRoleChoice})
                UserAddOCE = vNewChild
            Else
                UserAddOCE = False
            End If
        Else
            UserAddOCE = False
        End If
    End Function
    ''' <summary>
    ''' Asks for an FCD and then a role, and creates one row with fcl_id and role_id. It returns the
    ''' new ID, or False if either dialog yields -1.
    ''' </summary>
    Private Function UserAddFCE(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Dim aChoice = UserSelectGenericObj("FCD", "Select FCD")
        If aChoice <> -1 Then
            Dim aRoleChoice = UserSelectGenericObj("Role", "Select Role")
            If aRoleChoice <> -1 Then
                Dim sObjectName As Object = GetRoleName(aRoleChoice)
                Dim sFCDName As Object = GetFCDName(aChoice)
                Dim sPromptName As Object = "Role [" & sObjectName & "] : FCD [" & sFCDName & "]"
                Dim vNewChild As Object = CreateGenericChild(ParentObject, sPromptName, ChildTypeKey, New Object() {"fcl_id", "role_id"}, New Object() {aChoice, aRoleChoice})
                UserAddFCE = vNewChild
            Else
                UserAddFCE = False
            End If
        Else
            UserAddFCE = False
        End If

    End Function
    ''' <summary>
    ''' Under a PLRoleChild node, the role is the parent's parent, so no role dialog is shown;
    ''' elsewhere the user picks a role. The user then picks several FCDs, and one FCE row named
    ''' after each FCD is created. The new IDs are collected in the same growing array as
    ''' UserAddOCD, and False is returned on any empty step.
    ''' </summary>
    Private Function UserAddFCEMulti(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Dim aRoleChoice
        If TypeOf ParentObject Is PLRoleChild Then
            aRoleChoice = ParentObject.Parent.ID
        Else
            aRoleChoice = UserSelectGenericObj("Role", "Select Role")
        End If
        If aRoleChoice <> -1 Then
            ' FCDs that already have an fce row for this role are left out of the list, so the
            ' same pair is not offered twice.
            Dim aChoice = UserSelectGenericObjMulti("FCD", "Select FCDs to Assign", "WHERE id NOT IN (SELECT fcl_id FROM fce WHERE role_id = " & CInt(aRoleChoice) & ")", New Object() {"Id"}, New Object() {5000, 3000, 3500, 500})
            If IsArray(aChoice) Then
                Dim sObjectName As Object = GetRoleName(aRoleChoice)
                Dim vNewChild As Object
                Dim aNewChildren
                Dim sFCDName
                Dim varTmp
                Dim iNext As Integer
                For iNext = LBound(aChoice) To UBound(aChoice)
                    sFCDName = GetFCDName(aChoice(iNext))
                    varTmp = sFCDName
                    vNewChild = CreateGenericChild(ParentObject, varTmp, ChildTypeKey, New Object() {"fcl_id", "role_id"}, New Object() {aChoice(iNext), aRoleChoice})
                    If IsArray(aNewChildren) Then
                        ReDim Preserve aNewChildren(UBound(aNewChildren) + 1)
                    Else
                        ReDim aNewChildren(1)
                    End If
                    aNewChildren(UBound(aNewChildren)) = vNewChild
                Next iNext
                UserAddFCEMulti = aNewChildren
            Else
                UserAddFCEMulti = False
            End If
        Else
            UserAddFCEMulti = False
        End If

    End Function

    ''' <summary>
    ''' Works like UserAddFCEMulti, but for OCDs. Existing links are checked in the ace table, and
    ''' each new row is written with acl_id and role_id.
    ''' </summary>
    Private Function UserAddOCEMulti(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Dim aRoleChoice
        If TypeOf ParentObject Is PLRoleChild Then
            aRoleChoice = ParentObject.Parent.ID
        Else
            aRoleChoice = UserSelectGenericObj("Role", "Select Role")
        End If
        If aRoleChoice <> -1 Then
            ' OCDs already linked to this role through an ace row are filtered out of the list.
            Dim aChoice = UserSelectGenericObjMulti("OCD", "Select OCDs to Assign", "WHERE id NOT IN (SELECT acl_id FROM ace WHERE role_id = " & CInt(aRoleChoice) & ")", New Object() {"Id"}, New Object() {5500, 3000, 4500, 500})
            If IsArray(aChoice) Then
                Dim sObjectName As Object = GetRoleName(aRoleChoice)
                Dim vNewChild As Object
                Dim aNewChildren
                Dim sOCDName
                Dim varTmp
                Dim iNext As Integer
                For iNext = LBound(aChoice) To UBound(aChoice)
                    sOCDName = GetOCDName(aChoice(iNext))
                    varTmp = sOCDName
                    vNewChild = CreateGenericChild(ParentObject, varTmp, ChildTypeKey, New Object() {"acl_id", "role_id"}, New Object() {aChoice(iNext), aRoleChoice})
                    If IsArray(aNewChildren) Then
                        ReDim Preserve aNewChildren(UBound(aNewChildren) + 1)
                    Else
                        ReDim aNewChildren(1)
                    End If
                    aNewChildren(UBound(aNewChildren)) = vNewChild
                Next iNext
                UserAddOCEMulti = aNewChildren
            Else
                UserAddOCEMulti = False
            End If
        Else
            UserAddOCEMulti = False
        End If

    End Function
    ''' <summary>
    ''' Asks for a role name as free text; no browse is given and the dialog runs in eText mode. An
    ''' empty entry or a non-array result returns False. Otherwise a role is created with
    ''' access_mode ExplicitGrant and object_access_mode ExplicitRevoke, and the two admint fields
    ''' get the same pair. The name is used as entered, without trimming.
    ''' </summary>
    Private Function UserAddRole(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Dim tmprt As Object

        Dim oThis As IBrowsable = Nothing
        Dim vRet As Object
        tmprt = UserSelectMultiple(oThis, False, enumSelectMode.eText, "Enter a name for the " & ChildTypeName, Nothing, Nothing, Nothing, UIConsoleHWND, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        If IsArray(tmprt) Then
            tmprt = tmprt(LBound(tmprt))
        Else
            tmprt = ""
        End If
        If Len(tmprt) > 0 Then
            vRet = CreateGenericChild(ParentObject, tmprt, ChildTypeKey, New Object() {"access_mode", "object_access_mode", "admint_access_mode", "admint_object_access_mode"}, New Object() {eAccessMode.ExplicitGrant, eAccessMode.ExplicitRevoke, eAccessMode.ExplicitGrant, eAccessMode.ExplicitRevoke})
            UserAddRole = vRet
        Else
            UserAddRole = False
        End If
    End Function


    ''' <summary>
    ''' Asks for a login name, trims it, and checks it with GetLoginID. A result of 0 is taken to
    ''' mean the name is free. Any other result raises LOGIN_NAME_USED with the existing ID. An
    ''' empty name after trimming returns False.
    ''' </summary>
    Private Function UserAddLogin(ByRef ParentObject As IBrowsable, ByVal ChildTypeKey As String, ByVal ChildTypeName As String)
        Dim tmprt As Object

        Dim oThis As IBrowsable = Nothing
        Dim vRet As Object
        tmprt = UserSelectMultiple(oThis, False, enumSelectMode.eText, "Enter a name for the " & ChildTypeName, Nothing, Nothing, Nothing, UIConsoleHWND, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, UIConsoleMouseX, UIConsoleMouseY, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        If IsArray(tmprt) Then
            ' Trimming happens before the length test, so a name of only spaces counts as empty.
            tmprt = Trim(tmprt(LBound(tmprt)))
        Else
            tmprt = ""
        End If
        Dim iNextLoginID As Integer
        If Len(tmprt) > 0 Then
            iNextLoginID = GetLoginID(CStr(tmprt), "", CType(-1, eIxmerixWSLoginModes), -1)
            If iNextLoginID = 0 Then
                'OK, new users start out active so barred = 0
                vRet = CreateGenericChild(ParentObject, tmprt, ChildTypeKey, New Object() {"type_id", "barred", "pswd"}, New Object() {CType(1, eIxmerixWSLoginModes), 0, ""})
            Else
                GLOB.AXLentAdmin.Errors("LOGIN_NAME_USED").RaiseMe(New Object() {iNextLoginID})
            End If
            UserAddLogin = vRet
        Else
            UserAddLogin = False
        End If
    End Function

    ''' <summary>
    ''' Deletes an OCD inside one transaction. Its ace rows go first, then the acl row itself, so no
    ''' ace row is left pointing at a missing acl.
    ''' </summary>
    Private Sub DeleteOCD(ByVal ID As Integer)
        On Error GoTo ErrHand
        GData.Connection.BeginTrans()
        Dim sSQL As String
        ' bTrans is False before this line runs. If BeginTrans itself fails, the handler therefore
        ' skips RollbackTrans.
        Dim bTrans As Boolean = True
        'Delete all ACEs
        sSQL = "DELETE FROM ace WHERE acl_id = " & ID
        ' GetDataRecordset is used here to run a DELETE statement.
        GData.GetDataRecordset(sSQL)
        sSQL = "DELETE FROM acl WHERE id = " & ID
        GData.GetDataRecordset(sSQL)
        GData.Connection.CommitTrans()
        ' bTrans is cleared once the commit succeeds, so the handler never rolls back work that is
        ' already committed.
        bTrans = False
        Exit Sub

ErrHand:
        ' Err details are pushed before the rollback and raised again by PopError afterwards, so
        ' the caller receives the error from the failed step.
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        If bTrans Then
            GData.Connection.RollbackTrans()
        End If
        bTrans = False
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    ''' <summary>
    ''' Deletes an FCD in one transaction. Its fce rows are removed before the fcl row, and the
    ''' error handling matches DeleteOCD.
    ''' </summary>
    Private Sub DeleteFCD(ByVal ID As Integer)
        On Error GoTo ErrHand
        GData.Connection.BeginTrans()
        Dim sSQL As String
        Dim bTrans As Boolean = True
        'Delete all FCEs
        sSQL = "DELETE FROM fce WHERE fcl_id = " & ID
        GData.GetDataRecordset(sSQL)
        sSQL = "DELETE FROM fcl WHERE id = " & ID
        GData.GetDataRecordset(sSQL)
        GData.Connection.CommitTrans()
        bTrans = False
        Exit Sub

ErrHand:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        If bTrans Then
            GData.Connection.RollbackTrans()
        End If
        bTrans = False
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    ''' <summary>
    ''' Deletes a login in one transaction. Its role_assign rows are removed first, then the accesor
    ''' row.
    ''' </summary>
    Private Sub DeleteLogin(ByVal ID As Integer)
        On Error GoTo ErrHand
        GData.Connection.BeginTrans()
        Dim sSQL As String
        Dim bTrans As Boolean = True
        sSQL = "DELETE FROM role_assign WHERE accesor_id = " & ID
        GData.GetDataRecordset(sSQL)
        sSQL = "DELETE FROM accesor WHERE id = " & ID
        GData.GetDataRecordset(sSQL)
        GData.Connection.CommitTrans()
        bTrans = False
        Exit Sub

ErrHand:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        If bTrans Then
            GData.Connection.RollbackTrans()
        End If
        bTrans = False
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    ''' <summary>
    ''' Deletes a role in one transaction. Its assignments, ace rows and fce rows are removed before
    ''' the role row, which matches the confirmation text in GetGenericObjectDeleteMsg.
    ''' </summary>
    Private Sub DeleteRole(ByVal ID As Integer)
        On Error GoTo ErrHand
        GData.Connection.BeginTrans()
        Dim sSQL As String
        Dim bTrans As Boolean = True
        sSQL = "DELETE FROM role_assign WHERE role_id = " & ID
        GData.GetDataRecordset(sSQL)
        sSQL = "DELETE FROM ace WHERE role_id = " & ID
        GData.GetDataRecordset(sSQL)
        sSQL = "DELETE FROM fce WHERE role_id = " & ID
        GData.GetDataRecordset(sSQL)
        sSQL = "DELETE FROM role WHERE id = " & ID
        GData.GetDataRecordset(sSQL)
        GData.Connection.CommitTrans()
        bTrans = False
        Exit Sub

ErrHand:
        PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
        If bTrans Then
            GData.Connection.RollbackTrans()
        End If
        bTrans = False
        PopError(CError.RaiseActions.eRaiseAndClear)
    End Sub

    ''' <summary>
    ''' Makes a type description plural by adding "s" before any bracketed suffix. For "Widget
    ''' (Daily)", InStr returns 7, so Left gives "Widget" and Mid gives " (Daily)", and the result
    ''' is "Widgets (Daily)". A name with no " (" just gets a trailing "s", so "Widget" becomes
    ''' "Widgets".
    ''' </summary>
    Private Function MapName(ByVal Name As String) As String
        Dim iChar As Integer = InStr(Name, " (")
        If iChar > 0 Then
            Name = Left(Name, iChar - 1) & "s" & Mid(Name, iChar)
        Else
            Name = Name & "s"
        End If
        Return Name
    End Function

    ''' <summary>
    ''' Parallel to GetRequestStatusDescs: the ID at each index matches the description at the same
    ''' index, so eRunning pairs with "Processing".
    ''' </summary>
    Private Function GetRequestStatusIDs()
        GetRequestStatusIDs = New Object() {PLMonitor.eRequestStatus.eWaiting, PLMonitor.eRequestStatus.eRunning, PLMonitor.eRequestStatus.eCompleteSuccess, PLMonitor.eRequestStatus.eCompleteFail, PLMonitor.eRequestStatus.eCancelled, PLMonitor.eRequestStatus.eTerminated, PLMonitor.eRequestStatus.eDelivered, PLMonitor.eRequestStatus.eShelled}
    End Function
    ''' <summary>
    ''' The order must match GetRequestStatusIDs entry for entry, since the two arrays are paired by
    ''' index.
    ''' </summary>
    Private Function GetRequestStatusDescs()
        GetRequestStatusDescs = New Object() {"Waiting", "Processing", "Complete (Success)", "Complete (Fail)", "Cancelled", "Terminated", "Delivered", "Shelled"}
    End Function

    ''' <summary>
    ''' Reads extra_1 from the role's current row. MapNull turns a null into 0, so only a stored
    ''' value of 1 makes the role read-only, and any other value lets DeleteRole proceed.
    ''' </summary>
    Public Function IsReadOnlyRole(ByRef Browse As IBrowsable) As Boolean
        'Return True if user marked this role as READONLY
        Return (MapNull(Browse.RawData.Fields("extra_1"), 0) = 1)
    End Function

#End Region
End Module
