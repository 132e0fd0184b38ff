''' <summary>
''' Holds the built-in English text for error messages, labels and progress captions, keyed by
''' identifier. A shared constructor fills one shared Dictionary exactly once by calling
''' SetupDefaultStrings, before the class is first used, and GetStrings hands out that same
''' dictionary. Values use two placeholder styles. The %1, %2 style is filled by
''' IntegratedStringResourceTable.GetStringByResourceID, and the {0} style is left alone by that
''' method. Line breaks are written as the two-character sequences \n and \r because Visual Basic
''' literals have no backslash escapes, and GetStringByResourceID turns those pairs into real line
''' feeds and carriage returns.
''' </summary>
Friend Class DefaultEnglishStrings
    ''' <summary>
    ''' Shared by the whole application domain and built with the default, case-sensitive string
    ''' comparer, so a lookup must match a key's exact casing; only the shared constructor fills it.
    ''' </summary>
    Private Shared _stringtable As New Dictionary(Of String, String)

    ''' <summary>
    ''' Runs once, before the first access to any shared member. If an Add inside
    ''' SetupDefaultStrings throws, for example on a repeated key, the type fails to initialize and
    ''' every later use of the class raises TypeInitializationException.
    ''' </summary>
    Shared Sub New()
        SetupDefaultStrings()
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws ArgumentException on a key already present, so this must run only once
    ''' against the empty table; a second call would fail on its first Add, and every key in the
    ''' list must be distinct.
    ''' </summary>
    Private Shared Sub SetupDefaultStrings()

        ' Placeholders are numbered from %1. Looked up through GetStringByResourceID with the
        ' value "timeout", this gives "Couldn't connect to the metadatabase -  timeout", keeping
        ' both spaces before the value.
        _stringtable.Add("ERR_DRILL_COULDNT_CONNECT_TO_METABASE", "Couldn't connect to the metadatabase -  %1")
        _stringtable.Add("ERR_DRILL_COULDNT_LOCATE_DRILLDOWN_REPORT", "The drilldown report %1 required to perform the drilldown doesn't exist")
        _stringtable.Add("ERR_DRILL_COULDNT_LOCATE_DRILLDOWN_REPORT_CONTAINER_LINK", "The container link for report %1 required to perform the drilldown doesn't exist")
        ' Values are matched by position: %1 takes the container id and %2 the report, so "7" and
        ' "Sales" give "The container with id 7 for report Sales required to perform the drilldown
        ' doesn't exist".
        _stringtable.Add("ERR_DRILL_DRILLDOWN_REPORT_CONTAINER_DOESNT_EXIST", "The container with id %1 for report %2 required to perform the drilldown doesn't exist")
        _stringtable.Add("ERR_DRILL_DRILLDOWN_REPORT_CONNECTION_DOESNT_EXIST", "The connection with id %1 for report %2 required to perform the drilldown doesn't exist")
        _stringtable.Add("ERR_DRILL_DRILLDOWN_TENANTCODE_DOESNT_EXIST_IN_TENANT_CACHE", "Company %1 not found in tenant connection cache")
        ' The \n pairs are plain characters here and become line feeds only when
        ' GetStringByResourceID converts them; the \n\n pair leaves a blank line before the
        ' uniqueness note. Four values fill row number, data object, row values and column list,
        ' in that order.
        _stringtable.Add("ERR_DATA_DUPLICATE_DATAOBJECT", "A row with duplicates was encountered at row number %1 for data object %2\nThe values are: \n%3\n\nThe combination of columns [%4] needs to be unique for every row")
        ' Pairs with the DETAIL key below: this heading takes no values, while the detail line
        ' takes the object, the sheet name and the column list as %1 to %3.
        _stringtable.Add("ERR_DATA_MISSING_SHEETDATA_FOR_DATAOBJECT_HEADING", "The workbook does not contain sheets with valid data for the following:")
        _stringtable.Add("ERR_DATA_MISSING_SHEETDATA_FOR_DATAOBJECT_DETAIL", "%1 (requires a sheet named %2 with named range columns [%3])")
        _stringtable.Add("ERR_DATA_NULLVALUE_IN_DATAOBJECT_COLUMN", "A null value in column %1 was encountered at row number %2 for data object %3")
        ' Has no placeholders, so any values passed with this key are ignored by the %n
        ' replacement.
        _stringtable.Add("ERR_REPORT_DESIGNER_NOT_LICENSED", "Report Designer license required")
        _stringtable.Add("ERR_ACCOUNT_SET_DOESNT_EXIST", "Account set %1 doesn't exist")
        _stringtable.Add("LABEL_BALANCE_DRILLDOWN_SHEET_PREFIX", "Drill Balance")
        ' The balance and transaction no-data keys hold the same text but stay separate entries,
        ' so either can be reworded without affecting the other.
        _stringtable.Add("ERR_DRILL_BALANCE_DRILLDOWN_NODATA", "There is no drill down data for selected cell")
        _stringtable.Add("ERR_DRILL_TRANSACTION_DRILLDOWN_NODATA", "There is no drill down data for selected cell")
        _stringtable.Add("LABEL_TRANSACTION_DRILLDOWN_SHEET_PREFIX", "Drill Transactions")
        _stringtable.Add("ERR_DRILLDOWN_EMPTYCELL", "Please select a cell which has a supported formula to drill down")
        _stringtable.Add("ERR_DRILLDOWN_CELLFORMULA_NOTDRILLABLE_TO_BALANCE", "Please select a cell which has a supported formula to drill down")
        ' The "1" in this text is literal; only a percent sign followed by a number counts as a
        ' placeholder.
        _stringtable.Add("ERR_DRILLDOWN_CELLFORMULA_HAS_MORE_THAN_ONE_DRILLABLE_FUNCTION", "The formula in this cell has more than 1 GL function - it is only possible to drilldown into a cell formula that has 1 GL function")
        _stringtable.Add("ERR_DRILLDOWN_CACHED_FUNCTION_EVALUATION_FAILURE", "Couldn't perform function evaluation")
        _stringtable.Add("ERR_DRILLDOWN_CELLFORMULA_NOTDRILLABLE_TO_TRANSACTIONS", "Please select a cell which has a supported formula to drill down to transactions.")
        _stringtable.Add("ERR_ACCOUNT_SET_INVALID_GLLINK_EXPRESSION", "Invalid GL Link expression in account set %1")
        _stringtable.Add("ERR_PARSE_GLLINK_INVALIDBRACKETS", "Incorrect Brackets Structure")
        _stringtable.Add("ERR_PARSE_GLLINK_INVALIDACCOUNTSET", "Incorrect Account Set")
        _stringtable.Add("ERR_PARSE_GLLINK_INVALIDACCOUNTRANGE", "Incorrect Account Range")
        _stringtable.Add("ERR_PARSE_GLLINK_INVALIDMATHEXPRESSION", "Incorrect Mathematical Expression")
        _stringtable.Add("ERR_PARSE_GLLINK_INVALIDCHARACTER", "Incorrect Input Character")
        ' Same shape as the GL period and GL year keys below: %1 is the expression, %2 the reason
        ' and %3 the character position. For example "A+", "Incorrect Mathematical Expression" and
        ' "2" give "Invalid GL Link A+ - Incorrect Mathematical Expression near character number
        ' 2".
        _stringtable.Add("ERR_PARSE_GLLINK_INVALIDGENERAL", "Invalid GL Link %1 - %2 near character number %3")
        _stringtable.Add("ERR_PARSE_GLPERIOD_INVALID", "Invalid GL Period %1 - %2 near character number %3")
        _stringtable.Add("ERR_PARSE_GLYEAR_INVALID", "Invalid GL Year %1 - %2 near character number %3")
        ' The whole value is %1, so the result is exactly the first value passed; with no values
        ' it comes back as the literal text %1.
        _stringtable.Add("ERR_FUNCTIONERROR_EXCEL_CELL_MESSAGE", "%1")
        ' With the value "year" this reads "Please enter a valid year".
        _stringtable.Add("ERR_FUNCTION_ARG_ISNOT_NUMBER", "Please enter a valid %1")
        _stringtable.Add("ERR_DATALOAD_FAILED", "Invalid data - %1")
        ' The square brackets around %1 are literal text, so the company code is shown inside
        ' them.
        _stringtable.Add("ERR_NO_CURRENT_YEAR_FOUND_FOR_COMPANY", "No current year found for company [%1]")
        _stringtable.Add("ERR_NO_COMPANYNAME_FOUND_FOR_COMPANY", "No company name found for company code [%1]")
        _stringtable.Add("ERR_NO_CURRENT_PERIOD_FOUND_FOR_COMPANY", "No current period found for company [%1]")
        _stringtable.Add("ERR_REPORT_TREE_NOTFOUND_DOESNT_EXIST", "Reporting tree [%1] doesn't exist")
        _stringtable.Add("ERR_REPORT_TREE_NOTFOUND_NAMEBLANK", "Invalid report tree name - report tree name shouldn't be blank")
        _stringtable.Add("ERR_REPORT_TREE_COULDNT_FIND_UNITPATHS", "Couldn't find report tree paths for tree [%1]")
        ' The square brackets and > separators are literal message text, not placeholders; only %1
        ' is replaced.
        _stringtable.Add("ERR_REPORT_TREE_INVALID_PATH", "Invalid reporting tree unit path [%1]. Path should be of the format [TREENAME>PARENT>PARENT>...>UNIT]")
        _stringtable.Add("ERR_REPORT_TREEUNITPATH_REPORTTREENAMEBLANK", "Can't process blank reporting tree name")
        _stringtable.Add("ERR_REPORT_TREEUNITPATH_DOESNT_EXIST", "Reporting tree unit path [%1] doesn't exist")
        _stringtable.Add("ERR_REPORT_TREEUNITPATH_NULLUNITS_FOUND", "NULL units encountered")
        _stringtable.Add("ERR_REPORT_TREEUNITPATH_ZEROUNITS_FOUND", "Zero units found")
        _stringtable.Add("LABEL_TASKPANE_REPORTTREES_NOREPORTTREESCREATED", "no reporting trees created")
        _stringtable.Add("LABEL_REPORT_TREE_VIEW_HEADING", "REPORTING TREE")
        _stringtable.Add("LABEL_DATALOAD_START", "Loading Data...")
        _stringtable.Add("LABEL_DATALOAD_COMPLETE", "Loading Data Complete")
        _stringtable.Add("LABEL_DATALOAD_ERROR_TITLE", "Problem Loading Data")
        _stringtable.Add("ERR_VIEWREPORTTREE_TREE_DOESNT_EXIST", "Reporting tree [%1] doesn't exist")
        _stringtable.Add("LABEL_TASKPANE_TAB_LAYOUTS", "layouts")
        _stringtable.Add("LABEL_TASKPANE_TAB_LISTS", "lists")
        _stringtable.Add("LABEL_TASKPANE_TAB_FORMULAS", "formulas")
        _stringtable.Add("LABEL_TASKPANE_TAB_TREES", "trees")
        _stringtable.Add("LABEL_TASKPANE_TAB_TOOLS", "tools")
        _stringtable.Add("LABEL_TASKPANE_BUTTON_MANAGELAYOUTS", "Manage")
        _stringtable.Add("LABEL_TASKPANE_BUTTON_MANAGETREES", "Manage")
        _stringtable.Add("LABEL_TASKPANE_HEADING", "FINANCIALS")
        _stringtable.Add("LABEL_TASKPANE_COMPANY_SELECTOR_DROPDOWNHEADING", "Select a GL Company")
        _stringtable.Add("LABEL_TASKPANE_MISSING_ACCOUNTS_HEADING", "Missing Accounts")
        _stringtable.Add("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWNHEADING", "View")
        _stringtable.Add("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWN_CURRENT_SHEET", "Current Sheet")
        _stringtable.Add("LABEL_TASKPANE_MISSING_ACCOUNTS_DROPDOWN_ALL_SHEETS", "All Sheets")
        _stringtable.Add("LABEL_MISSING_ACCOUNTS_HEADING", "Missing Accounts")
        _stringtable.Add("LABEL_MISSING_ACCOUNTS_BODY_GOOD", "Hooray! You have no missing accounts.")
        _stringtable.Add("LABEL_MISSING_ACCOUNTS_BODY_BAD", "You have accounts which exist in your report data that are missing from your layout(s).")
        _stringtable.Add("LABEL_HOMEPANE_MENUOPTION_FINANCIALS", "FINANCIALS")
        _stringtable.Add("LABEL_HOMEPANE_MENUOPTION_BUDGETS", "BUDGETS")
        _stringtable.Add("LABEL_HOMEPANE_MENUOPTION_BUDGETING", "BUDGETING")
        _stringtable.Add("LABEL_HOMEPANE_BUTTON_BUDGETING", "Budgeting")
        _stringtable.Add("LABEL_HOMEPANE_BUTTON_DESIGNER", "Designer")
        ' The doubled space after "Couldn't" and the space after \n are both kept, so after
        ' conversion the second line starts with a space before the range name from %1.
        _stringtable.Add("ERROR_WORKBOOK_METADATALOCATIONNAMEDRANGE_NOT_FOUND", "Couldn't  determine metadata location.\n %1 named range does not exist.")
        _stringtable.Add("LABEL_EXCEL_ADDINSMENU_RDA_TITLE", "Report Designer Add-in")
        _stringtable.Add("LABEL_EXCEL_ADDINSMENU_RDA_SHOWTASKPANE", "Show Task Pane")
        _stringtable.Add("ERROR_SHOWTASKPANE_DATANOTVALID", "This workbook does not have valid data to use in the Report Designer Add-in")
        _stringtable.Add("ERROR_TITLE_SHOWTASKPANE_DATANOTVALID", "Workbook not valid")
        _stringtable.Add("ERROR_TITLE_SHOWTASKPANE_UNHANDLEDERROR", "An unexpected error occurred")

        _stringtable.Add("LABEL_EXCEL_RIGHTCLICK_DRILLDOWN", "Drill Down")
        'Label shown in progress for the Drill Down 
        _stringtable.Add("LABEL_DRILLDOWN_PROGRESS", "Loading Data...")
        'Label shown as header for the Drill Down in case of Error
        _stringtable.Add("LABEL_DRILLDOWN_ERRORHEADING", "Drill Down Problem")
        'Message shown as header when an unhandled error is encountered in the taskpane
        _stringtable.Add("LABEL_UNHANDLEDERROR_TASKPANE_ERRORHEADING", "Oops! A Problem")
        _stringtable.Add("ERROR_TITLE_UNHANDLEDERROR", "Error")
        ' After conversion the error text from %1 appears on its own line, preceded by one space.
        _stringtable.Add("ERROR_UNHANDLEDERROR", "An unexpected error occurred: \n %1")
        ' The in-cell and message-box out-of-memory keys carry the same text, and each can change
        ' on its own.
        _stringtable.Add("ERR_FUNCTIONERROR_EXCEL_CELL_OUTOFMEMORY_MESSAGE", "The report contains too much data. Please apply filters.")
        _stringtable.Add("ERR_FUNCTIONERROR_EXCEL_OUTOFMEMORY_MESSAGE_TITLE", "Warning!")
        _stringtable.Add("ERR_FUNCTIONERROR_EXCEL_OUTOFMEMORY_MESSAGE", "The report contains too much data. Please apply filters.")
        ' %1 sits directly after "Oops" with no space, so the value "!" gives "Oops! Sorry About
        ' This", while an empty value gives "Oops Sorry About This".
        _stringtable.Add("WARNING_TITLE", "Oops%1 Sorry About This")
        ' These three warnings end with \n then \r, which converts to a line feed followed by a
        ' carriage return, the reverse of the usual CR LF order.
        _stringtable.Add("WARNING_LARGE_DATA_32BIT_ABOVE3GB", "The amount of data this report needs to load exceeds the amount of memory you have available. Consider reducing the amount of data this report loads by applying filters or upgrading to a 64 bit environment with more memory.\n\r")
        _stringtable.Add("WARNING_LARGE_DATA_32BIT_NOT_ABOVE3GB", "The amount of data this report needs to load exceeds the amount of memory you have available. Consider reducing the amount of data this report loads by applying filters or upgrading your workstation memory.\n\r")
        _stringtable.Add("WARNING_LARGE_DATA_64BIT", "The amount of data this report needs to load exceeds the amount of memory you have available. Consider reducing the amount of data this report loads by applying filters or upgrading available memory.\n\r")
        '.............Password Creation/Entering Strings................
        _stringtable.Add("BUDGETING_ERR_CREATEPASSWORD_MINLENGTH_TITLE", "Minimum password length")
        ' The 3 is message text only; nothing in this table checks a password length.
        _stringtable.Add("BUDGETING_ERR_CREATEPASSWORD_MINLENGTH_TEXT", "Password must be of minimum 3 characters")
        _stringtable.Add("BUDGETING_ERR_CREATEPASSWORD_NOMATCH_TITLE", "Passwords do not match")
        _stringtable.Add("BUDGETING_ERR_CREATEPASSWORD_NOMATCH_TEXT", "Please make sure your passwords match")
        _stringtable.Add("BUDGETING_LOGIN_CREATEPASSWORD_HEADING", "You have not set a password to protect the budget settings. Please enter and confirm a password which will be used to limit access to these features")
        _stringtable.Add("BUDGETING_LOGIN_CREATEPASSWORD_BUTTON_PASSWORD", "Password")
        _stringtable.Add("BUDGETING_LOGIN_CREATEPASSWORD_BUTTON_CONFIRM", "Confirm Password")
        _stringtable.Add("BUDGETING_LOGIN_CREATEPASSWORD_BUTTON", "Next")
        _stringtable.Add("BUDGETING_LOGIN_PASSWORDKNOWN_HEADING", "Please enter your Sage Intelligence Budgeting password to access the security settings")
        _stringtable.Add("BUDGETING_LOGIN_PASSWORDKNOWN_BUTTON", "Sign in")
        _stringtable.Add("BUDGETING_LOGIN_PASSWORDKNOWN_ERROR_HEADING", "Sign in Problem")
        _stringtable.Add("BUDGETING_LOGIN_PASSWORDKNOWN_ERROR_TEXT", "Sorry you couldn't be signed in.Please be sure that you have used your Sage Intelligence Budget password.")
        _stringtable.Add("BUDGETING_LOGIN_FYP_LINK_TEXT", "Forgot your password?")
        _stringtable.Add("BUDGETING_LOGIN_CHANGEPASSWORD_LINK_TEXT", "Change Password")
        _stringtable.Add("BUDGETING_CHANGE_PASSWORD_TEXT", "Please enter your existing password before setting a new password")
        _stringtable.Add("BUDGETING_CHANGE_PASSWORD_BUTTON", "Change Password")
        _stringtable.Add("BUDGETING_CHANGE_PASSWORD_EXISTING_BUTTON", "Existing Password")
        _stringtable.Add("BUDGETING_CHANGE_PASSWORD_NEW_BUTTON", "New Password")
        _stringtable.Add("BUDGETING_CHANGE_PASSWORD_CONFIRM_BUTTON", "Confirm New Password")
        _stringtable.Add("BUDGETING_CHANGE_PASSWORD_INCORRECT_HEADING", "Ooops! Incorrect Password")
        _stringtable.Add("BUDGETING_CHANGE_PASSWORD_INCORRECT_TEXT", "The existing password entered is incorrect")
        '............... Reset Password strings.................
        _stringtable.Add("BUDGETING_RESET_PASSWORD_TEXT", "Please answer the security questions to reset your password")
        ' The count of three in this text matches the three question keys that follow, so the text
        ' and those keys change together.
        _stringtable.Add("BUDGETING_SECURITY_QUESTIONS_TEXT", "Please provide the answer to the security questions. You must answer all three security questions. These security questions will be used to reset your password should it be forgotten.")
        _stringtable.Add("BUDGETING_SECURITY_QUESTIONS_BUTTON_TEXT", "Save")
        _stringtable.Add("BUDGETING_SECURITY_QUESTION_ONE", "What is the name of the first school you attended?")
        ' yyyy/mm/dd is shown to the user as literal text; no date formatting is applied to it
        ' here.
        _stringtable.Add("BUDGETING_SECURITY_QUESTION_TWO", "What is your birth date (yyyy/mm/dd)?")
        _stringtable.Add("BUDGETING_SECURITY_QUESTION_THREE", "Who was your first employer?")
        _stringtable.Add("BUDGETING_ERR_SECURITYQUESTIONS_NOMATCH_TITLE", "Ooops! A Problem")
        _stringtable.Add("BUDGETING_ERR_SECURITYQUESTIONS_NOMATCH_TEXT", "Please provide the correct answers to the security questions")
        _stringtable.Add("BUDGETING_ERR_CREATEPASSWORD_QUESTION_NOTANSWERED_TITLE", "Ooops! A Problem")
        _stringtable.Add("BUDGETING_ERR_CREATEPASSWORD_QUESTION_NOTANSWERED_TEXT", "You must provide answers for all three security questions before saving.")
        ' ...........TOOLS BUDGETING CONTEXT MENU...................
        _stringtable.Add("BUDGETING_RESET_PASSWORD_BUTTON", "Reset Password")
        _stringtable.Add("BUDGETING_TOOLS_SAVE_HEADING", "Save Budget")
        _stringtable.Add("BUDGETING_TOOLS_SAVE_BUTTON", "Save")
        _stringtable.Add("BUDGETING_TOOLS_SAVE_TEXT", "Once you are happy with your budget values save your changes")
        _stringtable.Add("BUDGETING_TOOLS_REFRESH_HEADING", "Refresh")
        _stringtable.Add("BUDGETING_TOOLS_REFRESH_BUTTON", "Refresh")
        _stringtable.Add("BUDGETING_TOOLS_REFRESH_TEXT", "Refresh the budget values on your layout to show the most recent data.")
        _stringtable.Add("BUDGETING_TOOLS_PUBLISH_HEADING", "Publish to ERP")
        _stringtable.Add("BUDGETING_TOOLS_PUBLISH_BUTTON", "Publish")
        ' The @@erp@@ token passes through GetStringByResourceID unchanged, because that method
        ' only replaces %n markers and the \n and \r pairs. ReplaceTemplateStringResourceID
        ' matches only @@STRINGRESOURCE:key@@ markers, not this token.
        _stringtable.Add("BUDGETING_TOOLS_PUBLISH_TEXT", "Publish my budget changes to @@erp@@")
        '........................Setting Options..........................................
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_HEADING", "Budgets")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON", "Manage")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_TEXT", "Add budget codes to help manage different budgets throughout your budgeting cycle")
        _stringtable.Add("BUDGETING_SETTINGS_SECURITY_HEADING", "Security")
        _stringtable.Add("BUDGETING_SETTINGS_SECURITY_BUTTON", "Manage")
        _stringtable.Add("BUDGETING_SETTINGS_SECURITY_TEXT", "Add security by locking down the budget values that can be saved")
        '......................................Error Messages*......................
        _stringtable.Add("BUDGETING_TOOLS_REFRESH_ERROR_HEADING", "Error with refresh")
        _stringtable.Add("BUDGETING_TOOLS_SAVE_ERROR_HEADING", "Error with save")
        '.........................................Budget Codes
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_SELECT", "Select your Sage Intelligence budget code to edit or Select Add to add a new budget code.")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_NONE", "You have not created any Sage Intelligence Budget Codes. Select Add to create your budget codes.")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_CODE", "Budget Code")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_DESCRIPTION", "Description")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_SAVE", "Save and close")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_DELETE", "Delete budget")
        ' The four leading spaces are part of the stored value and are returned with it.
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_ADD", "    Add Budget")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_EMPTY_CODE", "Please enter a budget code before saving")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_NEW", "New budget")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_BUTTON_EDIT", "edit budget")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODES_SELECT_CURRENT", "Select your current budget")
        _stringtable.Add("BUDGETING_SECURITY_ACTIVEBUDGET_SAVE_NOTIFICATION_TEXT", "The budget values have been secured. You will only be able to save budget Values to the selected")

        _stringtable.Add("BUDGETING_TOOLS_DELETE_ERROR_HEADING", "Error with delete")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_CODE_IN_USE", "The budget code is currently in use and cannot be deleted")
        _stringtable.Add("BUDGETING_SETTINGS_BUDGET_SECURITY_HELP", "Select values which will be active for budgeting. The budget amounts captured will be restricted to the values selected below. It is recommended that you only select values relevant to your current budgeting cycle.")
        _stringtable.Add("BUDGETING_SECURITY_ACTIVEBUDGET_SAVE_NOTIFICATION_HEADING", "Saved")
        ' Unlike the %n keys, this uses a {0} composite-format slot that GetStringByResourceID
        ' does not touch; String.Format("Years ({0})", "3") would give "Years (3)". The
        ' budget-codes key below works the same way.
        _stringtable.Add("BUDGETING_SECURITY_ACTIVEBUDGET_SAVE_NOTIFICATION_FISCALYEARS", "Years ({0})")
        _stringtable.Add("BUDGETING_SECURITY_ACTIVEBUDGET_SAVE_NOTIFICATION_BUDGETCODES", "Budget Codes ({0})")
        ' The key is spelled CONJUCTIONS, and lookups must use this exact spelling.
        _stringtable.Add("BUDGETING_SECURITY_ACTIVEBUDGET_SAVE_NOTIFICATION_CONJUCTIONS", "Or")
        _stringtable.Add("BUDGETING_SECURITY_ACTIVEBUDGET_SAVE_BUTTON_TEXT", "Save")

        _stringtable.Add("BUDGETING_TOOLS_BUDGET_SAVE_COMPLETE_HEADING", "Saved!")
        _stringtable.Add("BUDGETING_TOOLS_BUDGET_SAVE_COMPLETE_TEXT", "Your Budget data was Saved Successfully")

        _stringtable.Add("BUDGETING_TOOLS_BUDGET_REFRESH_COMPLETE_HEADING", "Refreshed!")
        _stringtable.Add("BUDGETING_TOOLS_BUDGET_REFRESH_COMPLETE_TEXT", "Your Budget data was refreshed Successfully")
        _stringtable.Add("BUDGETING_TOOL_BUDGET_CODE_CODE_ALREADY_EXISTS_ERROR_HEADING", "Budget Code Exists")
        _stringtable.Add("BUDGETING_TOOL_BUDGET_CODE_CODE_ALREADY_EXISTS_ERROR_TEXT", "Please Choose Another Budget code")

        _stringtable.Add("PROGRESS_WHEN_SAVING_OCCURED_INFO", "Saving Your Data")
        _stringtable.Add("PROGRESS_WHEN_REFRESH_OCCURES_INFO", "Refreshing your Data")
        ' {0} takes the sheet name through String.Format-style formatting rather than through the
        ' %n replacement.
        _stringtable.Add("PROGRESS_WHEN_REEVALUATE_OCCURES_READ_INFO", "Re-evaluating Reads On Sheet: {0}")
        ' This key contains lower-case letters in Write. The case-sensitive dictionary here
        ' matches it only with that exact casing, while IntegratedStringResourceTable.GetKey
        ' upper-cases every key it stores or looks up.
        _stringtable.Add("PROGRESS_WHEN_REEVALUATE_OCCURES_Write_INFO", "Re-evaluating Writes On Sheet: {0}")

        _stringtable.Add("BUDGET_CODES_DELETE_CONFIRM_HEADING", "Delete")
        _stringtable.Add("BUDGET_CODES_DELETE_CONFIRM_TEXT", "Are you sure you want to delete this budget code?")

        _stringtable.Add("NO_HELP_FILE_FOUND_MODCOMMON_SHOWHELPFILE", "No Help File Found")
        _stringtable.Add("HELP_CLICK_ERROR_MODCOMMON_SHOWHELPFILE", "Help Click Error")
    End Sub

    ''' <summary>
    ''' Returns the shared dictionary itself, not a copy, so anything a caller adds or removes
    ''' changes the defaults for every later caller.
    ''' </summary>
    Friend Shared Function GetStrings() As Dictionary(Of String, String)
        Return _stringtable
    End Function
End Class
