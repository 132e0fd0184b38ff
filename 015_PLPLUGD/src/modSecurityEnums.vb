Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
''' <summary>
''' The ID and caption functions here come in pairs that callers match up by array index. Changing
''' the order or length of one list means changing its partner the same way, or captions will attach
''' to the wrong values.
''' </summary>
Module modSecurityEnums


    ''' <summary>
    ''' Sets how a permission list is read. By the captions, ExplicitGrant is pessimistic: an action
    ''' is allowed only when it is listed. ExplicitRevoke is optimistic: an action is allowed unless
    ''' it is listed.
    ''' </summary>
    Public Enum eAccessMode
        ''' <summary>
        ''' These values are the entries returned by GetFuncAccessModeIDs and GetObjAccessModeIDs.
        ''' ExplicitGrant sits at index 0 and lines up with the Pessimistic caption.
        ''' </summary>
        ExplicitGrant = 1
        ExplicitRevoke = 2
    End Enum

    ''' <summary>
    ''' GetFunctionRestrictiveStatus picks one of these values from the action ID alone.
    ''' GetRestrictiveIDs lists them in the order that matches "Allow Access" and "Deny Access".
    ''' </summary>
    Public Enum eRestrictiveStatus
        Grant = 1
        Revoke = 2
    End Enum

    ''' <summary>
    ''' Keeps the same order as GetSecurableObjectTypeDescs, because callers pair the two arrays by
    ''' index. OmitRoot drops Root and AdminRoot, so pass the same flag to both functions.
    ''' </summary>
    Public Function GetSecurableObjectTypeIDs(Optional ByVal OmitRoot As Boolean = False) As Object
        ' The short list has 7 entries and the full one has 9. Root and AdminRoot sit at full-list
        ' indexes 4 and 5, so every later type moves down by two when they are left out. For
        ' example, AdminConnection is index 6 in the full list but index 4 here.
        If OmitRoot Then
            GetSecurableObjectTypeIDs = New Object() {eMetaDataObjectType.Folder, eMetaDataObjectType.Report, eMetaDataObjectType.Container, eMetaDataObjectType.Connection, eMetaDataObjectType.AdminConnection, eMetaDataObjectType.AdminContainer, eMetaDataObjectType.AdminConnType}
        Else
            GetSecurableObjectTypeIDs = New Object() {eMetaDataObjectType.Folder, eMetaDataObjectType.Report, eMetaDataObjectType.Container, eMetaDataObjectType.Connection, eMetaDataObjectType.Root, eMetaDataObjectType.AdminRoot, eMetaDataObjectType.AdminConnection, eMetaDataObjectType.AdminContainer, eMetaDataObjectType.AdminConnType}
        End If
    End Function

    ''' <summary>
    ''' The captions must stay index-aligned with GetSecurableObjectTypeIDs for the same OmitRoot
    ''' value.
    ''' </summary>
    Public Function GetSecurableObjectTypeDescs(Optional ByVal OmitRoot As Boolean = False) As Object
        If OmitRoot Then
            ' This list holds seven captions, matching the seven IDs of the OmitRoot branch
            ' position for position.
            GetSecurableObjectTypeDescs = New Object() {"Folder", "Report", "Container", "Connection", "Connection (Admin)", "Container (Admin)", "Connection Type (Admin)"}
        Else
            ' The captions at indexes 4 and 5 belong to Root and AdminRoot in the matching ID
            ' list.
            GetSecurableObjectTypeDescs = New Object() {"Folder", "Report", "Container", "Connection", "Evdavia Home", "Evdavia Enterprise", "Connection (Admin)", "Container (Admin)", "Connection Type (Admin)"}
        End If
    End Function

    ''' <summary>
    ''' Repeats the captions from GetSecurableObjectTypeDescs for one type, so a caption changed
    ''' there must also change here. VB.Switch checks its condition and value pairs from left to
    ''' right and returns the value of the first true condition.
    ''' </summary>
    Public Function GetSecurableObjectTypeDescThis(ByVal ObjectTypeID As eMetaDataObjectType) As Object
        ' VB.Switch returns Nothing for a type that is not listed here.
        GetSecurableObjectTypeDescThis = VB.Switch(ObjectTypeID = eMetaDataObjectType.Folder, "Folder", ObjectTypeID = eMetaDataObjectType.Report, "Report", ObjectTypeID = eMetaDataObjectType.Container, "Container", ObjectTypeID = eMetaDataObjectType.Connection, "Connection", ObjectTypeID = eMetaDataObjectType.Root, "Evdavia Home", ObjectTypeID = eMetaDataObjectType.AdminRoot, "Evdavia Enterprise", ObjectTypeID = eMetaDataObjectType.AdminConnection, "Connection (Admin)", ObjectTypeID = eMetaDataObjectType.AdminContainer, "Container (Admin)", ObjectTypeID = eMetaDataObjectType.AdminConnType, "Connection Type (Admin)")
    End Function

    ''' <summary>
    ''' Holds the same two values as GetObjAccessModeIDs. Each pair is read by index against its own
    ''' caption function, so the two pairs can change separately.
    ''' </summary>
    Public Function GetFuncAccessModeIDs() As Object
        GetFuncAccessModeIDs = New Object() {eAccessMode.ExplicitGrant, eAccessMode.ExplicitRevoke}
    End Function

    ''' <summary>
    ''' Index 0 is the caption for ExplicitGrant and index 1 is the caption for ExplicitRevoke.
    ''' </summary>
    Public Function GetFuncAccessModeDescs() As Object
        GetFuncAccessModeDescs = New Object() {"Pessimistic (Explicit Permission Granting Required)", "Optimistic (Explicit Permission Revoking Required)"}
    End Function


    ''' <summary>
    ''' Same content and order as the function-level list above. Its captions come from
    ''' GetObjAccessModeDescs.
    ''' </summary>
    Public Function GetObjAccessModeIDs() As Object
        GetObjAccessModeIDs = New Object() {eAccessMode.ExplicitGrant, eAccessMode.ExplicitRevoke}
    End Function

    Public Function GetObjAccessModeDescs() As Object
        GetObjAccessModeDescs = New Object() {"Pessimistic (Explicit Permission Granting Required)", "Optimistic (Explicit Permission Revoking Required)"}
    End Function

    ''' <summary>
    ''' Grant at index 0 pairs with "Allow Access", and Revoke at index 1 pairs with "Deny Access".
    ''' </summary>
    Public Function GetRestrictiveIDs() As Object
        GetRestrictiveIDs = New Object() {eRestrictiveStatus.Grant, eRestrictiveStatus.Revoke}
    End Function

    Public Function GetRestrictiveDescs() As Object
        GetRestrictiveDescs = New Object() {"Allow Access", "Deny Access"}
    End Function

    ''' <summary>
    ''' Must stay index-aligned with GetFuncTypeDescs for the same type, because action captions are
    ''' found by position. A type with no Case here returns Nothing.
    ''' </summary>
    Public Function GetFuncTypeIDs(ByVal ObjectTypeID As eMetaDataObjectType) As Object

        ' One Case covers each of the nine types in the full GetSecurableObjectTypeIDs list.
        ' GetFuncTypeDescs must cover exactly the same types.
        Select Case ObjectTypeID

            Case eMetaDataObjectType.Root
                ' Two actions, captioned "Add Folders" and "Switch Output Mode" at the same
                ' indexes in GetFuncTypeDescs.
                GetFuncTypeIDs = New Object() {eSecuredActions.eAddFolder, eSecuredActions.eCEO}

            Case eMetaDataObjectType.Connection
                GetFuncTypeIDs = New Object() {eSecuredActions.eOpenFromConnection}

            Case eMetaDataObjectType.Container
                GetFuncTypeIDs = New Object() {eSecuredActions.eUses, eSecuredActions.eSelectForReport}

            Case eMetaDataObjectType.Folder
                ' Six actions with the all-actions entry first. The caption list for Folder has
                ' the same six positions, so "Add Reports" at index 2 matches eAddFile.
                GetFuncTypeIDs = New Object() {eSecuredActions.eFolderAllActions, eSecuredActions.eFolderOpen, eSecuredActions.eAddFile, eSecuredActions.eFolderEdit, eSecuredActions.eFolderDelete, eSecuredActions.eFolderUse}

            Case eMetaDataObjectType.Report
                ' Ten actions, spread over two lines with a continuation. Position 7, eHistory,
                ' matches the caption "Manage History".
                GetFuncTypeIDs = New Object() {eSecuredActions.eReportAllActions, eSecuredActions.eReportOpen, eSecuredActions.eReportEdit, eSecuredActions.eReportDelete, eSecuredActions.eReportMove, eSecuredActions.eReportCopy, _
                                               eSecuredActions.eReportUse, eSecuredActions.eHistory, eSecuredActions.eExport, eSecuredActions.eEditTemplate}

            Case eMetaDataObjectType.AdminRoot
                ' Eight administrative actions. The caption for eDoMetaBaseUpdate at index 4 is
                ' "Apply MetaBase Update".
                GetFuncTypeIDs = New Object() {eSecuredActions.eAdminAllActions, eSecuredActions.eAdminOpen, eSecuredActions.eAdminEdit, eSecuredActions.eLicenseManager, eSecuredActions.eDoMetaBaseUpdate, eSecuredActions.eCommunity, eSecuredActions.eReconfigureRenderers, eSecuredActions.eManageLogFiles}

            Case eMetaDataObjectType.AdminConnection
                GetFuncTypeIDs = New Object() {eSecuredActions.eAdminConnAllActions, eSecuredActions.eAdminConnOpen, eSecuredActions.eAddContainer, eSecuredActions.eAdminConnEdit, eSecuredActions.eAdminConnDelete, eSecuredActions.eAdminConnMove, eSecuredActions.eImportReport}

            Case eMetaDataObjectType.AdminContainer
                GetFuncTypeIDs = New Object() {eSecuredActions.eAdminContainerAllActions, eSecuredActions.eAdminContainerOpen, eSecuredActions.eAddExpression, eSecuredActions.eAdminContainerEdit, eSecuredActions.eAdminContainerDelete, eSecuredActions.eAdminContainerMove, eSecuredActions.eAdminContainerCopy}

            Case eMetaDataObjectType.AdminConnType
                ' Five actions. eMBFGeneration at index 4 matches "Create Metabase File".
                GetFuncTypeIDs = New Object() {eSecuredActions.eConnTypeAllActions, eSecuredActions.eConnTypeOpen, eSecuredActions.eAddConnections, eSecuredActions.eConnTypeEdit, eSecuredActions.eMBFGeneration}
        End Select

    End Function

    ''' <summary>
    ''' The number range alone decides the status. 9999 gives Grant and 10000 gives Revoke, so each
    ''' new action ID must fall on the intended side of 10000.
    ''' </summary>
    Public Function GetFunctionRestrictiveStatus(ByVal FunctionID As eSecuredActions) As eRestrictiveStatus
        ' The comparison uses the enum's underlying number, so what counts is the numeric value
        ' given to each eSecuredActions member, not its name.
        If FunctionID < 10000 Then
            GetFunctionRestrictiveStatus = eRestrictiveStatus.Grant
        Else
            GetFunctionRestrictiveStatus = eRestrictiveStatus.Revoke
        End If
    End Function

    ''' <summary>
    ''' Every array here must have the same length and order as the matching GetFuncTypeIDs array.
    ''' </summary>
    Public Function GetFuncTypeDescs(ByVal ObjectTypeID As eMetaDataObjectType) As Object
        ' A type with no Case here returns Nothing, just as in GetFuncTypeIDs.
        Select Case ObjectTypeID

            Case eMetaDataObjectType.Root
                ' These two captions line up with eAddFolder and eCEO in that order.
                GetFuncTypeDescs = New Object() {"Add Folders", "Switch Output Mode"}

            Case eMetaDataObjectType.Connection
                GetFuncTypeDescs = New Object() {"Access via Report"}

            Case eMetaDataObjectType.Container
                GetFuncTypeDescs = New Object() {"Use In Report", "Select For Report"}

            Case eMetaDataObjectType.Folder
                GetFuncTypeDescs = New Object() {"All Actions", "Open", "Add Reports", "Edit", "Delete", "Use"}

            Case eMetaDataObjectType.Report
                GetFuncTypeDescs = New Object() {"All Actions", "Open", "Edit", "Delete", "Move", "Copy", "Use", "Manage History", "Export", "Edit Template"}

            Case eMetaDataObjectType.AdminRoot
                ' Eight captions in the same order as the AdminRoot actions in GetFuncTypeIDs.
                GetFuncTypeDescs = New Object() {"All Actions", "Open", "Edit", "Access License Manager", "Apply MetaBase Update", "Access Community", "Configure Renderer", "Manage Log Files"}

            Case eMetaDataObjectType.AdminConnection
                GetFuncTypeDescs = New Object() {"All Actions", "Open", "Add Container", "Edit", "Delete", "Move", "Import Report"}

            Case eMetaDataObjectType.AdminContainer
                GetFuncTypeDescs = New Object() {"All Actions", "Open", "Add Expressions", "Edit", "Delete", "Move", "Copy"}

            Case eMetaDataObjectType.AdminConnType
                GetFuncTypeDescs = New Object() {"All Actions", "Open", "Add Connections", "Edit", "Create Metabase File"}
        End Select
    End Function

    ''' <summary>
    ''' Hands the login type to GetDescOfID together with the lists from IxmerixWSLoginModeDescs and
    ''' IxmerixWSLoginModeIDs. The lookup and the meaning of the False and True arguments are
    ''' decided in those functions.
    ''' </summary>
    Public Function IxmerixWSLoginModeDescription(ByVal LoginType As eIxmerixWSLoginModes) As String
        Return modIBrowsableExtensions.GetDescOfID(LoginType, IxmerixWSLoginModeDescs(False), IxmerixWSLoginModeIDs(False), True)
    End Function

    ''' <summary>
    ''' Starts as Nothing, so IsArray is false and the first call to GetLoginIDs runs the query.
    ''' </summary>
    Dim mvntLoginIDs As Object
    Public Function GetLoginIDs() As Object
        ' Loaded on first use and then held for the life of the process, so rows added later are
        ' not seen. While the stored result is not an array, the query runs again on each call.
        ' The other lists in this module are cached the same way.
        If Not IsArray(mvntLoginIDs) Then
            ' The query selects one column. The next line reshapes the result into the single list
            ' that callers index by position.
            mvntLoginIDs = GData.GetDataArray("SELECT id FROM accesor ORDER BY id")
            ' Writes the reshaped array back into the same field, so only the reshaped form is
            ' cached and returned.
            mvntLoginIDs = Array2DTo1D(mvntLoginIDs, -1)
        End If

        Return mvntLoginIDs
    End Function

    Dim mvntLoginDescs As Object
    Public Function GetLoginDescs() As Object
        ' Callers pair these names with GetLoginIDs by position, and each comes from its own read
        ' of the table.
        If Not IsArray(mvntLoginDescs) Then
            ' Both login queries sort by id, and that sort is what keeps the name at index i
            ' matched with the ID at index i. The two reads must therefore see the same rows.
            mvntLoginDescs = GData.GetDataArray("SELECT name FROM accesor ORDER BY id")
            mvntLoginDescs = Array2DTo1D(mvntLoginDescs, -1)
        End If

        Return mvntLoginDescs
    End Function

    Dim mvntRoleIDs As Object
    Public Function GetRoleIDs() As Object
        If Not IsArray(mvntRoleIDs) Then
            ' Role IDs follow the same load-once pattern. Their sort by id pairs them with the
            ' names from GetRoleDescs.
            mvntRoleIDs = GData.GetDataArray("SELECT id FROM role ORDER BY id")
            mvntRoleIDs = Array2DTo1D(mvntRoleIDs, -1)
        End If

        Return mvntRoleIDs
    End Function

    Dim mvntRoleDescs As Object
    Public Function GetRoleDescs() As Object
        If Not IsArray(mvntRoleDescs) Then
            ' Sorted by id to stay index-aligned with GetRoleIDs.
            mvntRoleDescs = GData.GetDataArray("SELECT name FROM role ORDER BY id")
            mvntRoleDescs = Array2DTo1D(mvntRoleDescs, -1)
        End If

        Return mvntRoleDescs
    End Function

    Dim mvntFCDIDs As Object
    Public Function GetFCDIDs() As Object
        If Not IsArray(mvntFCDIDs) Then
            ' IDs come from the fcl table and pair by position with GetFCDDescs, which reads the
            ' same table in the same order.
            mvntFCDIDs = GData.GetDataArray("SELECT id FROM fcl ORDER BY id")
            mvntFCDIDs = Array2DTo1D(mvntFCDIDs, -1)
        End If

        Return mvntFCDIDs
    End Function

    Dim mvntFCDDescs As Object
    Public Function GetFCDDescs() As Object
        If Not IsArray(mvntFCDDescs) Then
            ' Sorted by id to stay index-aligned with GetFCDIDs.
            mvntFCDDescs = GData.GetDataArray("SELECT name FROM fcl ORDER BY id")
            mvntFCDDescs = Array2DTo1D(mvntFCDDescs, -1)
        End If

        Return mvntFCDDescs
    End Function

    Dim mvntOCDIDs As Object
    Public Function GetOCDIDs() As Object
        If Not IsArray(mvntOCDIDs) Then
            ' IDs come from the acl table and pair by position with GetOCDDescs.
            mvntOCDIDs = GData.GetDataArray("SELECT id FROM acl ORDER BY id")
            mvntOCDIDs = Array2DTo1D(mvntOCDIDs, -1)
        End If

        Return mvntOCDIDs
    End Function

    Dim mvntOCDDescs As Object
    Public Function GetOCDDescs() As Object
        If Not IsArray(mvntOCDDescs) Then
            ' Sorted by id to stay index-aligned with GetOCDIDs.
            mvntOCDDescs = GData.GetDataArray("SELECT name FROM acl ORDER BY id")
            mvntOCDDescs = Array2DTo1D(mvntOCDDescs, -1)
        End If

        Return mvntOCDDescs
    End Function

    ''' <summary>
    ''' This enum starts at 0, unlike the other enums in this module, so eAdvancedSecurity is the
    ''' enum's default value.
    ''' </summary>
    Public Enum eSecurityModel
        eAdvancedSecurity = 0
        eUserLevelSecurity = 1
    End Enum

    ''' <summary>
    ''' The order matches GetSecurityModelDescs: "Advanced Security" at index 0 and "User Level
    ''' Security" at index 1.
    ''' </summary>
    Public Function GetSecurityModelIDs() As Object
        Return New Object() {eSecurityModel.eAdvancedSecurity, eSecurityModel.eUserLevelSecurity}
    End Function

    Public Function GetSecurityModelDescs() As Object
        Return New Object() {"Advanced Security", "User Level Security"}
    End Function
End Module
