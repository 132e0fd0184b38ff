Namespace My.Resources

    ''' <summary>
    ''' The tenant viewer's window, button, column and message texts, and its window icon.
    ''' </summary>
    <HideModuleName()>
    Friend Module Resources
        Friend ReadOnly Property FORM_HEADER_TEXT1 As String = "Tenant Connections"
        Friend ReadOnly Property BTNSAVE As String = "&Save"
        Friend ReadOnly Property BTNDELETE As String = "&Delete"
        Friend ReadOnly Property BTNCLOSE As String = "&Close"
        Friend ReadOnly Property COL_TENANTNAME As String = "Tenant"
        Friend ReadOnly Property COL_CONNTYPENAME As String = "Connection Type"
        Friend ReadOnly Property COL_DBSERVER As String = "Server"
        Friend ReadOnly Property COL_DBCATALOG As String = "Catalog"
        Friend ReadOnly Property COL_UID As String = "User ID"
        Friend ReadOnly Property COL_PSWD_NOACCESS As String = "Password"
        Friend ReadOnly Property MSGDELETETEXT As String = "Delete the selected tenant connection?"
        Friend ReadOnly Property MSGDELETEHEADER As String = "Delete Tenant Connection"
        Friend ReadOnly Property GENERAL_MESSAGE_HEADER As String = "Tenant Viewer"
        Friend ReadOnly Property METADATA_PATH_NOT_SUPPLIED As String = "The repository path was not supplied and no repository is registered."

        Friend ReadOnly Property TenantViewer As Icon
            Get
                Return New Icon(GetType(Resources).Assembly.GetManifestResourceStream("GarbeFen.TenantViewer.ico"))
            End Get
        End Property
    End Module
End Namespace
