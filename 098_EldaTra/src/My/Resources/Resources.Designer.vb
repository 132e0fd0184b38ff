Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("EldaTra.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property _48_lock() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_48_lock", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ADD_REPORT_TO_ROLE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("ADD_REPORT_TO_ROLE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ADD_ROLE_CONTINUE_MESSAGE() As String
            Get
                Return ResourceManager.GetString("ADD_ROLE_CONTINUE_MESSAGE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ADD_USER_COMPLETE() As String
            Get
                Return ResourceManager.GetString("ADD_USER_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ADD_USER_TO_ROLE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("ADD_USER_TO_ROLE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ADDED() As String
            Get
                Return ResourceManager.GetString("ADDED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property APPLICATION_HEADING() As String
            Get
                Return ResourceManager.GetString("APPLICATION_HEADING", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property BTNADDROLE() As String
            Get
                Return ResourceManager.GetString("BTNADDROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property BTNADDUSER() As String
            Get
                Return ResourceManager.GetString("BTNADDUSER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property BTNDELETEROLE() As String
            Get
                Return ResourceManager.GetString("BTNDELETEROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property BTNDELETEUSER() As String
            Get
                Return ResourceManager.GetString("BTNDELETEUSER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property BTNMANAGEUSERS() As String
            Get
                Return ResourceManager.GetString("BTNMANAGEUSERS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property BTNRENAMEUSER() As String
            Get
                Return ResourceManager.GetString("BTNRENAMEUSER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property BTNSETPASSWORD() As String
            Get
                Return ResourceManager.GetString("BTNSETPASSWORD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property BXSECM() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("BXSECM", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CANNOT_EDIT_SYS_ROLE() As String
            Get
                Return ResourceManager.GetString("CANNOT_EDIT_SYS_ROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CHKALLOWEDIT() As String
            Get
                Return ResourceManager.GetString("CHKALLOWEDIT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CHKSECURITYON() As String
            Get
                Return ResourceManager.GetString("CHKSECURITYON", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CHKSECURITYPARADIGM() As String
            Get
                Return ResourceManager.GetString("CHKSECURITYPARADIGM", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CLOSE_BUTTON_CAPTION() As String
            Get
                Return ResourceManager.GetString("CLOSE_BUTTON_CAPTION", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CONFIGURING_METADATA() As String
            Get
                Return ResourceManager.GetString("CONFIGURING_METADATA", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property CONFIRM_PASSWORD() As String
            Get
                Return ResourceManager.GetString("CONFIRM_PASSWORD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DEFAULT_PASSWORD_DETECTED_SECURITY_DISABLED() As String
            Get
                Return ResourceManager.GetString("DEFAULT_PASSWORD_DETECTED_SECURITY_DISABLED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DEFAULT_PASSWORD_DETECTED_SECURITY_DISABLED_HEADER() As String
            Get
                Return ResourceManager.GetString("DEFAULT_PASSWORD_DETECTED_SECURITY_DISABLED_HEADER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DELETE_ROLE() As String
            Get
                Return ResourceManager.GetString("DELETE_ROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DELETE_ROLE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("DELETE_ROLE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DELETE_ROLE_HEADER() As String
            Get
                Return ResourceManager.GetString("DELETE_ROLE_HEADER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DELETE_USER() As String
            Get
                Return ResourceManager.GetString("DELETE_USER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DELETE_USER_COMPLETE() As String
            Get
                Return ResourceManager.GetString("DELETE_USER_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DELETE_USER_HEADER() As String
            Get
                Return ResourceManager.GetString("DELETE_USER_HEADER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property DELETED() As String
            Get
                Return ResourceManager.GetString("DELETED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property EDIT_ROLE_NAME() As String
            Get
                Return ResourceManager.GetString("EDIT_ROLE_NAME", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ENTER_NEW_PASSWORD() As String
            Get
                Return ResourceManager.GetString("ENTER_NEW_PASSWORD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ENTER_NEW_USERNAME() As String
            Get
                Return ResourceManager.GetString("ENTER_NEW_USERNAME", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ENTER_PASSWORD() As String
            Get
                Return ResourceManager.GetString("ENTER_PASSWORD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ENTER_PASSWORD_MAS90() As String
            Get
                Return ResourceManager.GetString("ENTER_PASSWORD_MAS90", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ENTER_ROLE_NAME() As String
            Get
                Return ResourceManager.GetString("ENTER_ROLE_NAME", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ENTER_USER_PASSWORD() As String
            Get
                Return ResourceManager.GetString("ENTER_USER_PASSWORD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ENTER_USERNAME() As String
            Get
                Return ResourceManager.GetString("ENTER_USERNAME", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FILE_DOES_NOT_EXIST() As String
            Get
                Return ResourceManager.GetString("FILE_DOES_NOT_EXIST", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FILE_EXIT() As String
            Get
                Return ResourceManager.GetString("FILE_EXIT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FILE_MENU_TEXT() As String
            Get
                Return ResourceManager.GetString("FILE_MENU_TEXT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FILE_NOT_FOUND() As String
            Get
                Return ResourceManager.GetString("FILE_NOT_FOUND", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FORM_HEADER_TEXT() As String
            Get
                Return ResourceManager.GetString("FORM_HEADER_TEXT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property FORM_HEADER_TEXT1() As String
            Get
                Return ResourceManager.GetString("FORM_HEADER_TEXT1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GENERAL_ERROR_HEADER() As String
            Get
                Return ResourceManager.GetString("GENERAL_ERROR_HEADER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GENERAL_ERROR_PREFIX() As String
            Get
                Return ResourceManager.GetString("GENERAL_ERROR_PREFIX", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GROUP_BOX_GENERAL() As String
            Get
                Return ResourceManager.GetString("GROUP_BOX_GENERAL", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GROUP_BOX_ROLES() As String
            Get
                Return ResourceManager.GetString("GROUP_BOX_ROLES", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property GROUP_BOX_SORTBY() As String
            Get
                Return ResourceManager.GetString("GROUP_BOX_SORTBY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property HELP_ABOUT() As String
            Get
                Return ResourceManager.GetString("HELP_ABOUT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property HELP_CONTENTS() As String
            Get
                Return ResourceManager.GetString("HELP_CONTENTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property HELP_FILE_NOT_FOUND() As String
            Get
                Return ResourceManager.GetString("HELP_FILE_NOT_FOUND", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property HELP_MENU_TEXT() As String
            Get
                Return ResourceManager.GetString("HELP_MENU_TEXT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Help_Security_Manager_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Help_Security_Manager_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property INCORRECT_PASSWORD_TRY_AGAIN() As String
            Get
                Return ResourceManager.GetString("INCORRECT_PASSWORD_TRY_AGAIN", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property INVALID_ROLE_ALREADY_EXISTS() As String
            Get
                Return ResourceManager.GetString("INVALID_ROLE_ALREADY_EXISTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property INVALID_ROLE_HEADER() As String
            Get
                Return ResourceManager.GetString("INVALID_ROLE_HEADER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property INVALID_ROLE_NAME_TOO_LONG() As String
            Get
                Return ResourceManager.GetString("INVALID_ROLE_NAME_TOO_LONG", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property INVALID_ROLE_SYSTEM_ROLE() As String
            Get
                Return ResourceManager.GetString("INVALID_ROLE_SYSTEM_ROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LBL_PASSWORD() As String
            Get
                Return ResourceManager.GetString("LBL_PASSWORD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LBLCHANGEPASSWORD() As String
            Get
                Return ResourceManager.GetString("LBLCHANGEPASSWORD", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LBLHELP() As String
            Get
                Return ResourceManager.GetString("LBLHELP", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LBLHELPHEADING() As String
            Get
                Return ResourceManager.GetString("LBLHELPHEADING", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LBLONECLICKSELECT() As String
            Get
                Return ResourceManager.GetString("LBLONECLICKSELECT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LBLSEARCH() As String
            Get
                Return ResourceManager.GetString("LBLSEARCH", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LBLSECMANENABLED() As String
            Get
                Return ResourceManager.GetString("LBLSECMANENABLED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LOADING_DEFINITIONS() As String
            Get
                Return ResourceManager.GetString("LOADING_DEFINITIONS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LOADING_PLEASE_WAIT() As String
            Get
                Return ResourceManager.GetString("LOADING_PLEASE_WAIT", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LOADING_REPORTS() As String
            Get
                Return ResourceManager.GetString("LOADING_REPORTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LOADING_ROLES() As String
            Get
                Return ResourceManager.GetString("LOADING_ROLES", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property LOADING_USERS() As String
            Get
                Return ResourceManager.GetString("LOADING_USERS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Bitmap.
        '''</summary>
        Friend ReadOnly Property Lock_Security_Manager() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Lock_Security_Manager", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property NO_INI_FILE_FOUND() As String
            Get
                Return ResourceManager.GetString("NO_INI_FILE_FOUND", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property NO_PASSWORD_TRY_AGAIN() As String
            Get
                Return ResourceManager.GetString("NO_PASSWORD_TRY_AGAIN", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property NO_SEARCH_RESULTS() As String
            Get
                Return ResourceManager.GetString("NO_SEARCH_RESULTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PASSWORD_CANNOT_BE_BLANK() As String
            Get
                Return ResourceManager.GetString("PASSWORD_CANNOT_BE_BLANK", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PASSWORD_CHANGE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("PASSWORD_CHANGE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PASSWORD_SET_SUCCESSFULLY() As String
            Get
                Return ResourceManager.GetString("PASSWORD_SET_SUCCESSFULLY", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property PASSWORDS_DO_NOT_MATCH() As String
            Get
                Return ResourceManager.GetString("PASSWORDS_DO_NOT_MATCH", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RBSORTASC() As String
            Get
                Return ResourceManager.GetString("RBSORTASC", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RBSORTDESC() As String
            Get
                Return ResourceManager.GetString("RBSORTDESC", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RBSORTID() As String
            Get
                Return ResourceManager.GetString("RBSORTID", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RBSORTNAME() As String
            Get
                Return ResourceManager.GetString("RBSORTNAME", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property REMOVE_REPORT_FROM_ROLE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("REMOVE_REPORT_FROM_ROLE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property REMOVE_USER_FROM_ROLE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("REMOVE_USER_FROM_ROLE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property REMOVE_USERS_BEFORE_DELETING() As String
            Get
                Return ResourceManager.GetString("REMOVE_USERS_BEFORE_DELETING", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RENAME_USER_COMPLETE() As String
            Get
                Return ResourceManager.GetString("RENAME_USER_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property RENAMED() As String
            Get
                Return ResourceManager.GetString("RENAMED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ROLE() As String
            Get
                Return ResourceManager.GetString("ROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ROLE_ADDED() As String
            Get
                Return ResourceManager.GetString("ROLE_ADDED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ROLE_ASSIGNMENTS_WILL_BE_LOST() As String
            Get
                Return ResourceManager.GetString("ROLE_ASSIGNMENTS_WILL_BE_LOST", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ROLE_REPORT_EDITING_DISABLED() As String
            Get
                Return ResourceManager.GetString("ROLE_REPORT_EDITING_DISABLED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property ROLE_REPORT_EDITING_ENABLED() As String
            Get
                Return ResourceManager.GetString("ROLE_REPORT_EDITING_ENABLED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property AllaRixBI56() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AllaRixBI56", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SEARCH_TEXTBOX_CAPTION() As String
            Get
                Return ResourceManager.GetString("SEARCH_TEXTBOX_CAPTION", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property Security() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Security", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SECURITY_ENABLED_PASSWORD_NOT_SET() As String
            Get
                Return ResourceManager.GetString("SECURITY_ENABLED_PASSWORD_NOT_SET", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SECURITY_ENABLED_PASSWORD_NOT_SET_HEADER() As String
            Get
                Return ResourceManager.GetString("SECURITY_ENABLED_PASSWORD_NOT_SET_HEADER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SECURITY_MANAGER_LOADED() As String
            Get
                Return ResourceManager.GetString("SECURITY_MANAGER_LOADED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SECURITY_MODULE_DISABLED() As String
            Get
                Return ResourceManager.GetString("SECURITY_MODULE_DISABLED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SECURITY_MODULE_ENABLED() As String
            Get
                Return ResourceManager.GetString("SECURITY_MODULE_ENABLED", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SECURITY_PARADIGM_CHANGE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("SECURITY_PARADIGM_CHANGE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property SecurityManager() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SecurityManager", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized resource of type System.Drawing.Icon.
        '''</summary>
        Friend ReadOnly Property SecurityManager256() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("SecurityManager256", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SELECT_ALL_CHECKBOX_CAPTION1() As String
            Get
                Return ResourceManager.GetString("SELECT_ALL_CHECKBOX_CAPTION1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SELECT_ALL_CHECKBOX_CAPTION2() As String
            Get
                Return ResourceManager.GetString("SELECT_ALL_CHECKBOX_CAPTION2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property SET_PASSWORD_REMINDER() As String
            Get
                Return ResourceManager.GetString("SET_PASSWORD_REMINDER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TABFUNCTIONS() As String
            Get
                Return ResourceManager.GetString("TABFUNCTIONS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TABREPORTS() As String
            Get
                Return ResourceManager.GetString("TABREPORTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TABUSERS() As String
            Get
                Return ResourceManager.GetString("TABUSERS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_ADD_ROLE() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_ADD_ROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_ADD_USER() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_ADD_USER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_DELETE_ROLE() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_DELETE_ROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_DELETE_USER() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_DELETE_USER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_HEADING_REPORTS() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_HEADING_REPORTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_HEADING_USERS() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_HEADING_USERS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_RENAME_USER() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_RENAME_USER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_REPORTS() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_REPORTS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_SELECT_ROLE() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_SELECT_ROLE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property TOOLTIP_USERS() As String
            Get
                Return ResourceManager.GetString("TOOLTIP_USERS", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property USER() As String
            Get
                Return ResourceManager.GetString("USER", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property USER_PASSWORD_CHANGE_COMPLETE() As String
            Get
                Return ResourceManager.GetString("USER_PASSWORD_CHANGE_COMPLETE", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string.
        '''</summary>
        Friend ReadOnly Property USERS_ASSIGNED_TO_ROLE() As String
            Get
                Return ResourceManager.GetString("USERS_ASSIGNED_TO_ROLE", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
