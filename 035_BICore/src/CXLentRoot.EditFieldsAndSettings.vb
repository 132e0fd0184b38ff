' Builds the list of editable fields that the property editor shows for the root object, and
' exposes the session-backed values behind those fields. EditFields picks one block of fields from
' the mode flags (PastelConfigEdit, then EvolutionConfigEdit, then the normal load). It then adds
' the proxy or branding fields, and finally the tenant and OLAP extras. Field keys that start with
' "ME." match property names further down, and most of those properties read and write a GSesh key
' directly. A few setters also persist their value through GAPP.SaveSetting. Toolbar and icon
' members return pictures by key.
Imports PLLIB

Partial Public Class CXLentRoot
    Implements PLLIB.IBrowsable, PLLIB.IAddChildren, PLLIB.IEditable, PLLIB.IDisplay, PLLIB.ICustomMethods, PLLIB.IPasteInto, PLLIB.IMessageBoard, PLLIB.IPermissionCheck, PLLIB.ISnapChooseIcon, PLLIB.ISignalUI

    Public ReadOnly Property ToolbarPic(ByVal Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item
        Get
            ' Any error raised while converting the icon is swallowed, so an unknown key leaves
            ' the property returning Nothing instead of throwing.
            On Error Resume Next
            ' "SecurityManager" borrows the "SERIALISE" image; every other key is passed through
            ' unchanged as the icon name.
            If Key = "SecurityManager" Then ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture("SERIALISE") Else ToolbarPic = UpgradeHelpers.System_Drawing_Icon.IconToPicture(Key)
        End Get
    End Property

    ''' <summary>
    ''' Reports toolbar use unconditionally; the pictures for its keys come from ToolbarPic above.
    ''' </summary>
    Public ReadOnly Property UsesToolbar() As Boolean Implements PLLIB.ICustomMethods.UsesToolbar
        Get
            Return True
        End Get
    End Property

    ''' <summary>
    ''' The getter body is empty, so the property yields Nothing; the same holds for Preview below.
    ''' </summary>
    Public ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get
        End Get
    End Property

    Public ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get
        End Get
    End Property

    Public ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            ' The small icon is looked up by this object's TypeKEY rather than by a fixed name.
            Return TryGetIcon(TypeKEY)
        End Get
    End Property

    Public ReadOnly Property EditFields() As Microsoft.VisualBasic.Collection Implements PLLIB.IEditable.EditFields
        Get
            ' A new Collection is built on every read, so the field list reflects the current
            ' session and RawData values at that moment. Collection.Add raises on a duplicate key,
            ' which is why each branch below adds a given key at most once.
            Dim lcCollRet As New Microsoft.VisualBasic.Collection

            With lcCollRet
                ' The three branches are exclusive and tried in this order, so PastelConfigEdit
                ' wins if both config flags are set.
                If PastelConfigEdit Then

                    .Add(FieldFactory("ME.MetaDataServer", "MetaData Repository Location", 3, 1000, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.MetaDataServer")

                    ' The ManualPervasiveConfig session flag only changes the edit method of the
                    ' company and DDF fields, from plain input to the folder and DDF picker;
                    ' captions and lengths stay the same.
                    If CType(GSesh("ManualPervasiveConfig"), Boolean) Then
                        .Add(FieldFactory("ME.PastelCompany", "Pastel Company", 200, 255, PLLIB.enumEditMethod.eInputFoldersAndDDF, False, , , "ROOT"), "ME.PastelCompany")
                        .Add(FieldFactory("ME.PastelDDFDefault", "Default Pastel DDF File Folder", 200, 255, PLLIB.enumEditMethod.eInputFoldersAndDDF, False, , , "ROOT"), "ME.PastelDDFDefault")
                    Else
                        .Add(FieldFactory("ME.PastelCompany", "Pastel Company", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.PastelCompany")
                        .Add(FieldFactory("ME.PastelDDFDefault", "Default Pastel DDF File Folder", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.PastelDDFDefault")
                    End If

                    .Add(FieldFactory("ME.PVSDBName", "Auto Connect Assumed Pervasive Database Name", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.PVSDBName")

                    ' The same flag decides whether the remote-server toggle is offered at all.
                    ' With the flag false and UsePervasiveServer true, only the server name
                    ' appears, as plain input.
                    If CType(GSesh("ManualPervasiveConfig"), Boolean) Then
                        .Add(FieldFactory("ME.UsePervasiveServer", "Use Remote Pervasive Server", 3, 255, PLLIB.enumEditMethod.eInputConfirm, False, , , "ROOT"), "ME.UsePervasiveServer")
                        ' The server name field depends on the current UsePervasiveServer value,
                        ' so it appears or disappears only when EditFields is read again after the
                        ' toggle changes.
                        If UsePervasiveServer = True Then .Add(FieldFactory("ME.PervasiveServerName", "Remote Pervasive Server Name/Address", 200, 255, PLLIB.enumEditMethod.eInputPastelServer, False, , , "ROOT"), "ME.PervasiveServerName")
                    Else
                        If UsePervasiveServer = True Then .Add(FieldFactory("ME.PervasiveServerName", "Remote Pervasive Server Name/Address", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.PervasiveServerName")
                    End If

                    .Add(FieldFactory("ME.RegisteredPasServer", "Pastel Registered Server Path", 3, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.RegisteredPasServer")

                ElseIf EvolutionConfigEdit Then

                    ' The Evolution branch adds the three auto-connect fields itself. The later
                    ' auto-connect block excludes this mode, so they are not added twice.
                    ' AutoConnectPassword is never offered as a field.
                    .Add(FieldFactory("ME.MetaDataServer", "MetaData Repository Location", 3, 1000, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.MetaDataServer")
                    .Add(FieldFactory("ME.AutoConnectServer", "Auto Connect Server", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.AutoConnectServer")
                    .Add(FieldFactory("ME.AutoConnectCatalog", "Auto Connect Catalog", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.AutoConnectCatalog")
                    .Add(FieldFactory("ME.AutoConnectUser", "Auto Connect User", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.AutoConnectUser")

                Else 'Normal Load
                    ' When BrandingRmngEnabled is set, the normal load adds nothing here.
                    ' Otherwise the repository location shows only outside About and proxy
                    ' editing, and only when HideReportRepositoryPath is false.
                    If CBool(GSesh("BrandingRmngEnabled")) = True Then
                    Else
                        If AboutSolutionConfigEdit = False And ProxyEdit = False Then
                            If GSesh("HideReportRepositoryPath") = False Then
                                .Add(FieldFactory("ME.MetaDataServer", "MetaData Repository Location", 3, 1000, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.MetaDataServer")
                            End If
                        End If
                    End If
                End If

                ' Auto-connect and working-set fields are offered only in the normal load, each
                ' one gated by its own Show flag.
                If Not PastelConfigEdit And Not EvolutionConfigEdit Then
                    If ShowAutoConnectServer = True Then
                        .Add(FieldFactory("ME.AutoConnectServer", "Auto Connect Server", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.AutoConnectServer")
                    End If
                    If ShowAutoConnectCatalog = True Then
                        .Add(FieldFactory("ME.AutoConnectCatalog", "Auto Connect Catalog", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.AutoConnectCatalog")
                    End If
                    If ShowAutoConnectUser = True Then
                        .Add(FieldFactory("ME.AutoConnectUser", "Auto Connect User", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.AutoConnectUser")
                    End If

                    ' A Nothing or empty name compares as not greater than "", so both working-set
                    ' fields appear together only when a name is set.
                    If WorkingSetName > "" Then
                        .Add(FieldFactory("ME.WorkingSetName", "Current Working Set", 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.WorkingSetName")
                        ' The multi-line field displays the text composed by WorkingSetDetails,
                        ' which is up to 2000 characters here.
                        .Add(FieldFactory("ME.WorkingSetDetails", "Working Details Set", 200, 2000, PLLIB.enumEditMethod.eInputMultiLine, False, , , "ROOT"), "ME.WorkingSetDetails")
                    End If

                End If

                If INIFileEdit Or ProxyEdit Then
                    ' Both secured actions are passed to PermissionCheck. If the check fails, this
                    ' branch adds nothing, and the branding and name fallback in the Else part is
                    ' skipped as well.
                    If PermissionCheck(New Object() {PLLIB.eSecuredActions.ReportRepositoryConfigurationEdit, PLLIB.eSecuredActions.SammsAdmin}, -1) Then

                        If INIFileEdit Then
                        End If

                        If ProxyEdit Then
                            ' The combo takes two parallel arrays, so AccessTypeIDs and
                            ' AccessTypeDescs must keep the same order: index 0 pairs eDirect with
                            ' "DIRECT", and so on.
                            .Add(FieldFactory("AccessType", "Internet Access Type", 200, 30, PLLIB.enumEditMethod.eInputCombo, False, AccessTypeIDs, AccessTypeDescs, "ROOT"), "AccessType")

                            ' The extra fields depend on the AccessType stored in RawData. Proxy
                            ' gets the server address and the logon prompt, direct gets only the
                            ' logon prompt, and any other value, such as eDefault, gets neither.
                            If RawData.Fields("AccessType").Value = eIntAccessTypes.eProxy Then
                                .Add(FieldFactory("ProxyServer", "Proxy Server Address and Port (e.g. MyServer:8080)", 200, 1000, PLLIB.enumEditMethod.eInputInternetFreeText, False, , , "ROOT"), "ProxyServer")
                                .Add(FieldFactory("AccessAuthenticate", "Prompt for Proxy Logon", 200, 1000, PLLIB.enumEditMethod.eInputCombo, False, AccessAuthOptionsIDs, AccessAuthOptionsDescs, "ROOT"), "AccessAuthenticate")
                            ElseIf RawData.Fields("AccessType").Value = eIntAccessTypes.eDirect Then
                                .Add(FieldFactory("AccessAuthenticate", "Prompt for Proxy Logon", 200, 1000, PLLIB.enumEditMethod.eInputCombo, False, AccessAuthOptionsIDs, AccessAuthOptionsDescs, "ROOT"), "AccessAuthenticate")
                            End If
                        End If
                    End If

                Else

                    If GSesh("BrandingEnabled") = True Then

                        ' Contact fields and the logo appear only when branding is on and either
                        ' BrandingRmngEnabled is set or the About configuration is being edited.
                        If GSesh("BrandingRmngEnabled") Or AboutSolutionConfigEdit Then

                            If CBool(GSesh("BrandingContactEnabled")) = True Then
                                .Add(FieldFactory("app_soultion_name", "Solution Name", 200, 100, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "app_soultion_name")
                                .Add(FieldFactory("company_name", "Supplied By", 200, 100, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "company_name")

                                ' This field is named "tel" but is stored under the collection key
                                ' "Telephone", so a lookup by key must use "Telephone".
                                .Add(FieldFactory("tel", "Telephone", 200, 100, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "Telephone")
                                .Add(FieldFactory("fax", "Fax", 200, 100, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "fax")
                                .Add(FieldFactory("website", "Website", 200, 100, PLLIB.enumEditMethod.eInputInternet, False, , , "ROOT"), "website")
                                .Add(FieldFactory("email", "Email", 200, 50, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "email")

                                .Add(FieldFactory("support_url", "Support URL", 200, 100, PLLIB.enumEditMethod.eInputInternet, False, , , "ROOT"), "support_url")
                            End If

                            ' The logo field has an empty caption and is added whenever this
                            ' branch runs, whether or not the contact fields were added.
                            .Add(FieldFactory("about_logo", "", 128, 20000, PLLIB.enumEditMethod.eInputFileImageSymbols, False, , , "ROOT"), "about_logo")
                        End If
                    Else
                        ' The Count check sees every field added so far, such as the repository
                        ' location or the auto-connect fields. The "name" field therefore appears
                        ' only when the list is still empty. It is added without a key, so it can
                        ' be reached only by index.
                        If lcCollRet.Count = 0 Then .Add(FieldFactory("name", "Object Name", 200, 100, PLLIB.enumEditMethod.eInput, False, , , "ROOT"))
                    End If
                End If

                ' The tenant code is appended after every mode's fields when IsAllarixBI() holds
                ' and a tenant exists; its caption is the tenant alias rather than a fixed label.
                If IsAllarixBI() Then
                    If GetTenant() IsNot Nothing Then
                        .Add(FieldFactory("ME.TenantCode", GetTenantAlias(), 200, 255, PLLIB.enumEditMethod.eInput, False, , , "ROOT"), "ME.TenantCode")
                    End If
                End If


                ' In OLAP launch mode the date-dimension tool is always the last field in the
                ' list.
                If eLaunchMode = modIxsaNixAdmin.eRunMode.eOLAP Then
                    .Add(FieldFactory("DateDimTool", "Date Dimension Creation Tool", 200, 10, PLLIB.enumEditMethod.eInputDateDimTool, False, , , "ROOT"), "DateDimTool")
                End If
            End With

            Return lcCollRet

        End Get
    End Property

    ''' <summary>
    ''' Stores and returns whatever object is assigned, with no type check.
    ''' </summary>
    Public Property MessageBoard() As Object Implements PLLIB.IMessageBoard.MessageBoard
        Get
            MessageBoard = moMessageBoard
        End Get
        Set(ByVal Value As Object)
            moMessageBoard = Value
        End Set
    End Property

    Private menumMessageBoardType As PLLIB.eMessageBoardTypes

    Public Property MessageBoardType() As PLLIB.eMessageBoardTypes Implements PLLIB.IMessageBoard.MessageBoardType
        Get
            Return menumMessageBoardType
        End Get
        Set(ByVal Value As PLLIB.eMessageBoardTypes)
            menumMessageBoardType = Value
        End Set
    End Property

    ''' <summary>
    ''' The help file name is upper-cased, so comparisons against it should use upper case.
    ''' </summary>
    Public ReadOnly Property HelpFile() As String
        Get
            Return UCase(GetHelpFileName())
        End Get
    End Property

    ''' <summary>
    ''' A new array is returned on each read. Its order must stay aligned with AccessTypeDescs,
    ''' because the combo pairs the two by index.
    ''' </summary>
    Public ReadOnly Property AccessTypeIDs As Object
        Get
            'XL_GUI Specific Constants

            'Internet Connectivity
            Return New Object() {eIntAccessTypes.eDirect, eIntAccessTypes.eProxy, eIntAccessTypes.eDefault}
        End Get
    End Property

    Public ReadOnly Property AccessTypeDescs As Object
        Get
            'XL_GUI Specific Constants

            'Internet Connectivity
            Return New Object() {"DIRECT", "PROXY", "DEFAULT"}
        End Get
    End Property

    ''' <summary>
    ''' The values 0 and 1 pair by index with the localized "no" and "yes" texts in
    ''' AccessAuthOptionsDescs.
    ''' </summary>
    Public ReadOnly Property AccessAuthOptionsIDs As Object
        Get
            'Authentication Options
            Return New Object() {0, 1} 'eIntAccessAuthOpts
        End Get
    End Property
    Public ReadOnly Property AccessAuthOptionsDescs As Object
        Get
            Return New Object() {GLL("STATE_NO"), GLL("STATE_YES")}
        End Get
    End Property

    Public ReadOnly Property OutPutMode() As eOutputMode
        Get
            OutPutMode = menumOutputMode
        End Get
    End Property

    Public ReadOnly Property AvalableOutPutModeIDs() As Integer()
        Get
            ' The IDs pair by index with AvalableOutPutModeDescs. In ETL mode 5 maps to standard
            ' and 6 to debug execution; otherwise 1, 2 and 4 map to Excel, screen and screen
            ' debug.
            If eLaunchMode = modIxsaNixAdmin.eRunMode.eETL Then Return {5, 6}

            Return {1, 2, 4}
        End Get
    End Property

    Public ReadOnly Property AvalableOutPutModeDescs() As String()
        Get
            If eLaunchMode = modIxsaNixAdmin.eRunMode.eETL Then Return {GLL("OUT_MODE_STD_ETL_EXEC"), GLL("OUT_MODE_DEBUG_ETL_EXEC")}

            Return {GLL("OUT_MODE_EXCEL"), GLL("OUT_MODE_SCREEN"), GLL("OUT_MODE_SCREEN_DEBUG")}
        End Get
    End Property

    Public Property UI() As Object Implements PLLIB.ISignalUI.UI
        Get
            UI = moUI
        End Get
        Set(ByVal Value As Object)
            moUI = Value
        End Set
    End Property

    Public ReadOnly Property IconIdentifier() As String Implements PLLIB.ISnapChooseIcon.IconIdentifier
        Get
            Return "Sage"
        End Get
    End Property

    ''' <summary>
    ''' True for master or developer license levels, and for any level when RunningInIDE() is true.
    ''' </summary>
    Public ReadOnly Property ShowHandShakePinGenerator() As Boolean
        Get
            Return IsIn(New Object() {eLicenseLevel.eMaster, eLicenseLevel.eDeveloper}, GSesh("LicenseLevel")) Or RunningInIDE()
        End Get
    End Property

    ''' <summary>
    ''' Only the session value changes here; unlike UsePervasiveServer, nothing is saved through
    ''' GAPP. PVSDBName below behaves the same way.
    ''' </summary>
    Public Property PastelCompany() As String
        Get
            Return GSesh("PastelCompanyPath")
        End Get
        Set(ByVal value As String)
            GSesh("PastelCompanyPath") = value
        End Set
    End Property

    Public Property PVSDBName() As String
        Get
            Return GSesh("PastelDatabase")
        End Get
        Set(ByVal value As String)
            GSesh("PastelDatabase") = value
        End Set
    End Property

    Public Property UsePervasiveServer() As Boolean
        Get
            Return GSesh("UseRemotePervasiveServer")
        End Get
        Set(ByVal value As Boolean)
            GSesh("UseRemotePervasiveServer") = value
            ' CInt of a Boolean gives -1 for True and 0 for False, so those are the values saved
            ' under the "Pastel" section.
            GAPP.SaveSetting("UseRemotePervasiveServer", CInt(value), "Pastel")
        End Set
    End Property

    Public Property PervasiveServerName() As String
        Get
            Return GSesh("PervasiveServer")
        End Get
        Set(ByVal value As String)
            GSesh("PervasiveServer") = value
            ' The name is written to the session and saved unchanged under the "Pastel" section;
            ' the DDF path setter below follows the same pattern.
            GAPP.SaveSetting("PervasiveServer", value, "Pastel")
        End Set
    End Property

    Public Property PastelDDFDefault() As String
        Get
            Return GSesh("DefaultDDFPath")
        End Get
        Set(ByVal value As String)
            GSesh("DefaultDDFPath") = value
            GAPP.SaveSetting("DefaultDDFPath", value, "Pastel")
        End Set
    End Property



    ''' <summary>
    ''' Has no setter, so the "ME.RegisteredPasServer" field shows the session value PastelServerID
    ''' without a property to write it back.
    ''' </summary>
    Public ReadOnly Property RegisteredPasServer() As String
        Get
            Return GSesh("PastelServerID")
        End Get
    End Property

    Public Property AutoConnectServer() As String
        Get
            ' The auto-connect values live only in the session under @-wrapped keys; none of these
            ' setters persist through GAPP.
            Return CType(GSesh("@AUTO_CONN_SERVER@"), String)
        End Get
        Set(ByVal value As String)
            GSesh("@AUTO_CONN_SERVER@") = value
        End Set
    End Property

    Public Property AutoConnectCatalog() As String
        Get
            Return CType(GSesh("@AUTO_CONN_CATALOG@"), String)
        End Get
        Set(ByVal value As String)
            GSesh("@AUTO_CONN_CATALOG@") = value
        End Set
    End Property

    Public Property AutoConnectUser() As String
        Get
            Return CType(GSesh("@AUTO_CONN_USER@"), String)
        End Get
        Set(ByVal value As String)
            GSesh("@AUTO_CONN_USER@") = value
        End Set
    End Property

    ''' <summary>
    ''' The password is not offered in EditFields and is left out of WorkingSetDetails, so it is
    ''' reachable only through this property.
    ''' </summary>
    Public Property AutoConnectPassword() As String
        Get
            Return CType(GSesh("@AUTO_CONN_PASSWORD@"), String)
        End Get
        Set(ByVal value As String)
            GSesh("@AUTO_CONN_PASSWORD@") = value
        End Set
    End Property

    Public ReadOnly Property AutoConnectCubesPath() As String
        Get
            AutoConnectCubesPath = GSesh("@AUTO_CONN_CUBES_FOLDER@")
        End Get
    End Property

    Public ReadOnly Property AutoConnectReportHierarchy() As String
        Get
            AutoConnectReportHierarchy = GSesh("@WS_HIERARCHY@")
        End Get
    End Property

    Public ReadOnly Property MetaDataServer() As String
        Get
            ' The repository location comes from the session key ServerPath, and there is no
            ' setter.
            MetaDataServer = GSesh("ServerPath")
        End Get
    End Property

    Public ReadOnly Property WorkingSetName() As String
        Get
            WorkingSetName = GSesh("@WorkingSetName@")
        End Get
    End Property

    Public ReadOnly Property WorkingSetDetails() As String
        Get
            ' Builds one "key = value" line per auto-connect setting, in a fixed order, each
            ' ending with vbNewLine. For example, an AutoConnectServer of "SRV1" yields the line
            ' "@AUTO_CONN_SERVER@ = SRV1".
            WorkingSetDetails = "@AUTO_CONN_DW_CATALOG@ = " & AutoConnectDWCatalog & vbNewLine &
                "@AUTO_CONN_SERVER@ = " & AutoConnectServer & vbNewLine &
                "@AUTO_CONN_CATALOG@ = " & AutoConnectCatalog & vbNewLine &
                "@AUTO_CONN_USER@ = " & AutoConnectUser & vbNewLine &
                "@AUTO_CONN_CUBES_FOLDER@ = " & AutoConnectCubesPath & vbNewLine &
                "@WS_HIERARCHY@ = " & AutoConnectReportHierarchy & vbNewLine

            ' WorkingSetPeriodVariables is appended after the last newline, so its text starts on
            ' a fresh line.
            WorkingSetDetails &= WorkingSetPeriodVariables

        End Get
    End Property

    Public ReadOnly Property AutoConnectDWCatalog() As String
        Get
            AutoConnectDWCatalog = GSesh("@AUTO_CONN_DW_CATALOG@")
        End Get
    End Property

    Public ReadOnly Property WorkingSetETLs() As String
        Get
            ' Returns the raw session text under @DW_ETL_UNITS@ with no parsing.
            WorkingSetETLs = GSesh("@DW_ETL_UNITS@")
        End Get
    End Property

    Public ReadOnly Property WorkingSetConnectedSoftwarePackage() As String
        Get
            WorkingSetConnectedSoftwarePackage = GSesh("@PACKAGE_NAME@")
        End Get
    End Property

End Class
