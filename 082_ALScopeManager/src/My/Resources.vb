Namespace My.Resources

    ''' <summary>
    ''' The scope manager's window, menu, label and message texts, and the tree's folder and report
    ''' images (blank placeholders).
    ''' </summary>
    <HideModuleName()>
    Friend Module Resources
        Friend ReadOnly Property FORM_CAPTION As String = "Tenant Scope Manager"
        Friend ReadOnly Property BTNCLOSE As String = "&Close"
        Friend ReadOnly Property FILE_MENU_TEXT As String = "&File"
        Friend ReadOnly Property FILE_CLOSE As String = "&Close"
        Friend ReadOnly Property HELP_MENU_TEXT As String = "&Help"
        Friend ReadOnly Property HELP_CONTENTS As String = "&Contents"
        Friend ReadOnly Property HELP_ABOUT As String = "&About"
        Friend ReadOnly Property HELP_FILE_NOT_FOUND As String = "Help file not found."
        Friend ReadOnly Property LBLOBJECT As String = "Reports and folders"
        Friend ReadOnly Property LBLSCOPE As String = "Tenants with access"
        Friend ReadOnly Property TENANT_LIST_HEADER As String = "All tenants"
        Friend ReadOnly Property GENERAL_ERROR As String = "Error"
        Friend ReadOnly Property GENERAL_MESSAGE_HEADER As String = "Tenant Scope Manager"
        Friend ReadOnly Property NO_ITEM_SELECTED As String = "At least one tenant, or all tenants, must be selected."
        Friend ReadOnly Property NO_PARAMETERS As String = "No repository was given: start the program with the repository connection (-REPOS=)."

        Friend ReadOnly Property _32_report As Bitmap = New Bitmap(32, 32)
        Friend ReadOnly Property _32_accountants_pack_report As Bitmap = New Bitmap(32, 32)
    End Module
End Namespace
