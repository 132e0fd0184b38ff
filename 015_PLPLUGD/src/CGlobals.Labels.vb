' Supplies the program's user-facing wording as pairs of display text and key.
' BuildLablesCollection makes one AppendLabel call per entry, passing oModule first, the display
' text second and an upper-case key third, in one straight run with no branches or loops. The
' texts range from single words and menu captions to prompts of several lines, built by joining
' literals with vbCrLf. Many carry numbered markers such as %1 and %2 that stand for values named
' by the surrounding wording. Some texts put %2 before %1 or repeat %1, so a marker's number, not
' its place, ties it to a value. The comment lines only group the calls by screen or feature, and
' several texts appear under more than one key.
Imports System.IO
Imports System.Math
Imports System.Runtime.InteropServices
Imports VB = Microsoft.VisualBasic
Imports LAYOUT.PLLAYOUT
Imports Microsoft.VisualBasic.Compatibility

Partial Friend Class CGlobals


    ''' <summary>
    ''' Takes no arguments and returns nothing; all of its effect comes from the AppendLabel calls
    ''' that follow, made in source order. Each call uses the same argument order: oModule, then the
    ''' display text, then the key. A new entry must keep that order, because swapping the last two
    ''' would hand the wording over as the key and the key as the wording. Nothing in this method
    ''' checks a text's markers against anything, so a marker has to be written exactly as %1, %2
    ''' and so on, with the number its wording needs.
    ''' </summary>
    Public Sub BuildLablesCollection()
        'Dashboard client labels

        AppendLabel(oModule, "A report comprises a selection of data columns and rows which will be returned to an Excel Sheet.", "D_REPORT")
        ' The D_ keys hold one-sentence definitions of the report-building concepts: report,
        ' group, display, filter, sort, connection, container, expression and instance.
        ' D_CON_REPORT for consolidation reports belongs to the same set although it is added
        ' further down. None of them carries a marker, so no value has to be supplied for any of
        ' them.
        AppendLabel(oModule, "A Group is simply a container for grouping reports together logically in a folder type system.", "D_GROUP")


        ' Display, filter and sort share the D_RPTENTITY_ prefix, with a suffix naming the kind of
        ' report entity, so the three definitions sit side by side under one prefix.
        AppendLabel(oModule, "A Display is a column/field in a data container chosen to be a column for display in a report.", "D_RPTENTITY_DISPLAY")
        AppendLabel(oModule, "A Filter limits the rows of data in a report. Logic applied to a column in the data is used to decide which rows are present.", "D_RPTENTITY_FILTER")
        AppendLabel(oModule, "A Sort is used to specify the order in which data is placed into a report.", "D_RPTENTITY_SORT")
        AppendLabel(oModule, "A Connection describes a method and the parameters to use for establishing a connection to a supplier of data.", "D_CONNECTION")
        AppendLabel(oModule, "A Container is something which holds data and can be accessed through Data Connectivity API (specifically ODBC or OLE DB). Typical Containers ar RDBMS tables or views.", "D_CONTAINER")

        AppendLabel(oModule, "An Expression is a Data Field, SQL Expression, Excel Formula or Pass Through Variable defined on a Container for use in reports.", "D_EXPR")
        AppendLabel(oModule, "An Instance is a Report is a historical entry for a report that was run.", "D_INSTANCE")
        ' First entry with markers. %1 holds the entered value and %2 the field name, each inside
        ' square brackets, so leading or trailing spaces in a value stay visible against the
        ' brackets. With "abc" and "Amount" it reads "The Value [abc] is invalid for the Data Type
        ' of the Field [Amount]. Please try again."
        AppendLabel(oModule, "The Value [%1] is invalid for the Data Type of the Field [%2]. Please try again.", "INVALID_DATATYPE")
        ' %1 is a file name in brackets. The "(PR*)" earlier in the sentence is literal wording,
        ' not a marker, so it shows as written whatever %1 holds.
        AppendLabel(oModule, "The Viewer (PR*) file [%1] was created successfully.", "PIP_CREATED")
        ' The literal is split by vbCrLf, a carriage return and line feed, so %2, the returned
        ' error, starts on a line of its own after "The error returned was : ". %1 names the
        ' workbook in brackets on the first line. An error text that itself contains line breaks
        ' simply adds more lines below.
        AppendLabel(oModule, "An error occurred trying to do a forced shutdown of the Excel Workbook [%1]. Please shutdown the book manually. The error returned was : " & vbCrLf & "[%2]", "FAIL_FORCE_BOOK_CLOSE")
        ' %1 is the directory that could not be created, shown in brackets. The advice after it
        ' refers to the parent path and drive, so the value reads best as a full path.
        AppendLabel(oModule, "Could not create the directory [%1]. Please make sure that the parent path and drive exist and try again.", "CANT_CREATE_PATH")
        ' %1 is a count placed straight into the sentence with no brackets. With 3 the text ends
        ' "3 selected updates were applied." There is no singular form, so with 1 it reads "1
        ' selected updates".
        AppendLabel(oModule, "The Update Operation completed successfully. %1 selected updates were applied.", "SUCCESS_UPDATES")
        ' %1 is the row limit, written as a plain number before the word "rows". The text itself
        ' says the run continues, so it reads as a warning rather than as a stop.
        AppendLabel(oModule, "It appears that the Excel row limit of %1 rows has been exceeded for the report. The report will continue running but the results in the report will likely be erroneous. Please try and refine the data that is being returned to the report before running it again.", "XL_ROW_LIMIT_EXCEED")

        ' A plain yes-or-no question with no markers. Its wording asks whether to update now, so
        ' it fits a dialog answered with Yes or No.
        AppendLabel(oModule, "There have been Evdavia software updates downloaded by your Administrator since the last update was applied to this workstation. Would you like to Update Client Libraries on this workstation now?", "SOFT_UPDATES_AVAILABLE")


        ' %1 appears twice, and both places get the same value. With a value V, the text reads
        ' "...invalidate the", then the fixed product word, then " V keys and V will have to be
        ' re-performed online...". The fixed product word before the first marker is part of the
        ' literal and is not supplied.
        AppendLabel(oModule, "Warning: Deleting a license will invalidate the Evdavia %1 keys and %1 will have to be re-performed online before any of your users will be able to access Evdavia. Are you absolutely sure you wish to delete the license.", "DELETE_LIC_RESERIALISE")
        ' %1 is a folder name placed after "the folder" with no brackets, so a name with spaces
        ' runs straight into the sentence.
        AppendLabel(oModule, "There are no reports in the folder %1 to batch run.", "NO_REPS_IN_BATCH")
        AppendLabel(oModule, "A consolidation report is used to bring data together from multiple reports. It does not draw any data from a data container itself.", "D_CON_REPORT")
        ' These two texts differ only in what must be updated. Both name the same help topic by
        ' its title in parentheses, so that title appears twice and must be kept the same in both.
        AppendLabel(oModule, "To Use this feature please apply the necessary Metabase Update (See Get Software Updates Topic in Help)", "NEED_METABASE_UPDATE")
        AppendLabel(oModule, "To Use this feature please download the latest Evdavia.exe file (See Get Software Updates Topic in Help)", "NEED_CONSOLE_UPDATE")
        AppendLabel(oModule, "The MetaBase update was successfully applied.", "METABASE_UPDATE_SUCCESSFUL")
        ' The whole text is the marker %1, so what is shown is exactly the value supplied for it,
        ' with no fixed wording before or after.
        AppendLabel(oModule, "%1", "DEPENDANCY_LIST")
        AppendLabel(oModule, "You have chosen to manually add a license for a workstation. The preferred method is to allow workstations to claim licenses at first access. Would you like to continue adding the license manually?", "ADD_LICENSE_MANUAL")
        AppendLabel(oModule, "To run your updates manually you will need to select all the libraries you want updated and choose ""Run Selected Steps"" from the Tools menu.", "UPDATE_INSTRUCTIONS")
        ' Four markers laid out with blank lines: %1 (the customer) and %2 (the container) sit in
        ' brackets on the first line. After two vbCrLf comes "Container Pin Code: " with %3, then
        ' after two more "Expressions Pin Code: " with %4. The two codes therefore land on
        ' separate lines, each after an empty line.
        AppendLabel(oModule, "Please supply these Pin Codes to the customer [%1] to unlock the Container [%2] and its Expressions in their system: - " & vbCrLf & vbCrLf & "Container Pin Code: %3" & vbCrLf & vbCrLf & "Expressions Pin Code: %4", "SUPPLY_PIN_CODES")
        ' Markers appear out of order: %2 comes first, %1 follows "from" and returns at the end,
        ' and %3, the code, stands alone between two blank lines. With A for %1, B for %2 and 1234
        ' for %3 the text reads "The Hand Shake Pin Code for [B] to use to import reports from [A]
        ' is:", then a blank line, "1234", another blank line, and "Please supply this code to
        ' [A]."
        AppendLabel(oModule, "The Hand Shake Pin Code for [%2] to use to import reports from [%1] is:" & vbCrLf & vbCrLf & "%3" & vbCrLf & vbCrLf & "Please supply this code to [%1].", "SUPPL_HAND_SHAKE_PIN_CODE")
        ' Two vbCrLf in a row leave one empty line between the instruction and the note that the
        ' name is case sensitive and must match exactly.
        AppendLabel(oModule, "Enter the Company Name that is licensed to use the reports." & vbCrLf & vbCrLf & "This name is case sensitive and must be identical to the Serialized Company name.", "ENTER_LICENSED_COMPANY")
        ' Three paragraphs separated by blank lines. The second ends with a space before its
        ' break, so that line carries a trailing space, which changes nothing in the layout.
        AppendLabel(oModule, "Enter the Company Name to set up the Trust Relationship with." & vbCrLf & vbCrLf & "This is the company that will use the Handshake Pin Code to import Reports from the Licensed Company. " & vbCrLf & vbCrLf & "This name is case sensitive and must be identical to the Serialized Company name.", "ENTER_TRUSTED_COMPANY")
        ' %1 follows "you are", so it takes a phrase ending in -ing. The lower-case entries
        ' ACCESSING_DATA_FUNC ("accessing the data") and RUNNING_REPORT_FUNC ("running a report")
        ' further down fit that slot. %2 opens the second paragraph as the subject of "will now
        ' create", so it reads as a name. Blank lines separate the three parts, and the last part
        ' starts with two spaces.
        AppendLabel(oModule, "This is the first time that you are %1 for this Pastel Company." & vbCrLf & vbCrLf & "%2 will now create your data link." & vbCrLf & vbCrLf & "  Would you like to proceed?", "FIRST_PASTEL_CO_ACCESS")
        ' Ends with two vbCrLf, so the text finishes with a line break and an empty line. Anything
        ' shown after it starts one blank line lower.
        AppendLabel(oModule, "%1 uses the Pervasive ODBC layer to access your Pastel Data. A Pervasive Database Name must be created before data can be accessed." & vbCrLf & vbCrLf, "FIRST_PASTEL_CO_ACCESS_TECHNICAL")
        AppendLabel(oModule, "Please enter the the Username and Password of a user that has full Administrative rights on the Pervasive Server machine to create the Pervasive Database Name.", "FIRST_PASTEL_CO_ACCESS_CLI_SERVER")
        AppendLabel(oModule, "The Data Link has been created. You should now be able to access the data.", "PVS_DB_NAME_CREATED")
        AppendLabel(oModule, "Integration Details", "INTEGRATION_DET")
        ' "Selected ID : %1" puts a space on both sides of the colon, and the value follows with
        ' no brackets.
        AppendLabel(oModule, "Selected ID : %1", "OBJ_TOOLTIP")
        AppendLabel(oModule, "Show Advanced (Not available in this version)", "SHOW_ADV_NOT_AVAIL")
        ' %1 is a field name in brackets. The sentence asks for the metabase to be brought up to
        ' date, so the value is a field the metadata does not hold.
        AppendLabel(oModule, "A field [%1] has been referenced that does not exit in the metadata. Please make sure the metabase is up to date for this version of the software.", "METABASE_FIELD_MISSING")
        ' Two markers on one line: %1 names the kind of check and %2 the item in brackets. For
        ' example, "Expression" and "Total" give "Expression [Total] Check Succeeded."
        AppendLabel(oModule, "%1 [%2] Check Succeeded.", "CHECK_SUCCEEDED")
        AppendLabel(oModule, "Please specify the maximum number of rows that you would like included in the sample report.", "SPECIFY_SAMPLE_SIZE")
        ' HEAD_SAMPLE_SIZE is the short title and SPECIFY_SAMPLE_SIZE above is the question. This
        ' title-and-body split under separate keys recurs through the method, with the title key
        ' usually carrying HEAD in its name.
        AppendLabel(oModule, "Specify Sample Size", "HEAD_SAMPLE_SIZE")
        AppendLabel(oModule, "It may be edited if it is copied", "CAN_EDIT_IF_COPY")
        AppendLabel(oModule, "Program Error: Invalid return type.", "INVALID_RET_TYPE")
        AppendLabel(oModule, "Maximum seek cycles exceeded.", "MAX_SEEK")
        AppendLabel(oModule, "Seek Object Error", "SEEK_OBJ_ERR")
        AppendLabel(oModule, "There is a Problem", "THERE_IS_A_PROBLEM")

        ' The titles from here on are one to three words with no ending punctuation. Most of their
        ' keys start with HEAD_, but ERROR_HEAD, ERROR_OCCURRED_HEAD and UNKNOWN_HEAD carry HEAD
        ' at the end instead, so a search by prefix alone misses them.
        AppendLabel(oModule, "Error", "ERROR_HEAD")
        AppendLabel(oModule, "Error Occurred", "ERROR_OCCURRED_HEAD")
        AppendLabel(oModule, "Access Denied", "ACCESS_DENIED")
        AppendLabel(oModule, "Unhandled Error", "UNHANDLED_ERROR")
        AppendLabel(oModule, "Launch Error", "HEAD_LAUNCH_ERROR")
        AppendLabel(oModule, "Report Execution", "HEAD_REPORT_EXECUTE")
        AppendLabel(oModule, "Invalid Input", "INVALID_INPUT")
        AppendLabel(oModule, "Message", "HEAD_MESSAGE")
        ' "Complete" and "Completed", like "Success" and "Successful" below, are separate keys
        ' with near-identical text. Changing one leaves the other as it was.
        AppendLabel(oModule, "Complete", "HEAD_COMPLETE")
        AppendLabel(oModule, "Completed", "HEAD_COMPLETED")
        AppendLabel(oModule, "Failed", "HEAD_FAILED")
        AppendLabel(oModule, "Success", "HEAD_SUCCESS")
        AppendLabel(oModule, "Successful", "HEAD_SUCCESSFUL")
        AppendLabel(oModule, "No Data", "HEAD_NO_DATA")
        AppendLabel(oModule, "Completed Successfully", "HEAD_COMPLETE_SUCCESS")
        AppendLabel(oModule, "Check Failed", "HEAD_CHECK_FAILED")
        AppendLabel(oModule, "Cancelled", "HEAD_CANCELLED")
        AppendLabel(oModule, "Status", "HEAD_STATUS")
        AppendLabel(oModule, "Unknown", "UNKNOWN_HEAD")
        AppendLabel(oModule, "No Selection", "HEAD_NO_SELECT")
        ' %1 is a count before "Objects". With 1 it reads "1 Objects", since there is no singular
        ' entry.
        AppendLabel(oModule, "%1 Objects", "HEAD_OBJ_COUNT")

        AppendLabel(oModule, "Save Changes", "HEAD_SAVE_CHANGES")
        ' HEAD_YES and HEAD_NO are upper case and hold the same text as STATE_YES and STATE_NO
        ' further down, while STATE_YES_LCASE and STATE_NO_LCASE hold the mixed-case forms. Each
        ' key carries its own copy, so editing one does not change the others.
        AppendLabel(oModule, "YES", "HEAD_YES")
        AppendLabel(oModule, "NO", "HEAD_NO")
        AppendLabel(oModule, "Select an item", "SELECT_ITEM")
        AppendLabel(oModule, "Select Date", "SELECT_DATE")
        ' "Select: %1" has a colon, while PROMPT_SELECT_OBJECT further down is "Select %1" without
        ' one. They are two different keys for two near-identical texts.
        AppendLabel(oModule, "Select: %1", "SELECT_OBJECT")
        AppendLabel(oModule, "Choose Datasources", "SELECT_DATASOURCES")
        ' %1 ends the sentence after "for the", so it takes a noun such as an object kind. With
        ' "Folder" it reads "Specify a name for the Folder", with no end mark.
        AppendLabel(oModule, "Specify a name for the %1", "SPECIFY_NAME_FOR_ITEM")
        AppendLabel(oModule, "Please select the type of report to create", "SELECT_REPORT_TYPE")
        'PLPLUGIN.DLL Labels
        AppendLabel(oModule, "Analyzing", "HEAD_ANALYZING")
        ' Status texts for the stages of a run, mostly in pairs of an in-progress form and a
        ' finished form under different keys, such as CONNECTING and CONNECTED, CREATING_BOOK and
        ' BOOK_CREATED, RENDERING_DATA and DATA_RENDERED. The two forms of a pair are often not
        ' next to each other, so editing a stage means finding both keys.
        AppendLabel(oModule, "Check for Cube Existence", "CHECKING_CUBE_EXIST")
        AppendLabel(oModule, "Creating Cube", "CREATING_CUBE")
        AppendLabel(oModule, "Deleting Cube", "DELETING_CUBE")
        AppendLabel(oModule, "Disconnected", "DISCONNECTED")
        AppendLabel(oModule, "Disconnecting", "DISCONNECTING")
        AppendLabel(oModule, "Analysis Complete", "ANALYSIS_COMPLETE")
        AppendLabel(oModule, "Connected", "CONNECTED")
        AppendLabel(oModule, "Connecting", "CONNECTING")
        AppendLabel(oModule, "Writing Job Entry", "WRITING_JOB")
        AppendLabel(oModule, "Execute Completed", "EXECUTE_COMPLETED")
        AppendLabel(oModule, "Executing", "EXECUTING")
        ' EXECUTING_PRE_ETL, EXECUTING_VIA_CACHE and their finished forms PRE_ETL_EXECUTED and
        ' EXECUTING_VIA_CACHE_COMPLETE follow the same in-progress and finished pattern, with the
        ' key wording differing between the two forms.
        AppendLabel(oModule, "Executing Pre ETL Script", "EXECUTING_PRE_ETL")
        AppendLabel(oModule, "Executing via Cache", "EXECUTING_VIA_CACHE")
        AppendLabel(oModule, "Execute via Cache Completed", "EXECUTING_VIA_CACHE_COMPLETE")
        AppendLabel(oModule, "Job Entry Written", "JOB_WRITTEN")
        AppendLabel(oModule, "Parallel Filter Complete", "PARALLEL_FILT_COMPLETE")
        AppendLabel(oModule, "Parallel Filtering", "PARALLEL_FILTERING")
        AppendLabel(oModule, "Parallel Query Executing", "PARALLEL_QUERY_EXECUTING")
        AppendLabel(oModule, "Parallel Query Complete", "PARALLEL_QUERY_COMPLETE")
        AppendLabel(oModule, "Pre ETL Script Executed", "PRE_ETL_EXECUTED")
        AppendLabel(oModule, "Retrieving", "RETRIEVING")
        AppendLabel(oModule, "Activating Report", "ACTIVATING_REPORT")
        AppendLabel(oModule, "Add-Ins Link Refreshed", "ADDINS_REFRESHED")
        AppendLabel(oModule, "Applying Field Aliases", "APPLYING_ALIASES")
        AppendLabel(oModule, "Auditing Report", "AUDITING_REPORT")
        AppendLabel(oModule, "WorkBook Closed", "BOOK_CLOSED")
        AppendLabel(oModule, "Excel Workbook Created", "BOOK_CREATED")
        AppendLabel(oModule, "Workbook Summary Information Written", "BOOK_SUMMARY_WRITTEN")
        ' CALCULATED and CALCULATING wrap the same kind of value in %1 with no brackets. With
        ' "Sheet1" they read "Calculated Sheet1" and "Calculating Sheet1".
        AppendLabel(oModule, "Calculated %1", "CALCULATED")
        AppendLabel(oModule, "Calculating %1", "CALCULATING")
        AppendLabel(oModule, "Cancelling", "CANCELLING")
        AppendLabel(oModule, "Closing Workbook", "CLOSING_BOOK")
        AppendLabel(oModule, "Creating Excel Workbook", "CREATING_BOOK")
        AppendLabel(oModule, "Data Rendered", "DATA_RENDERED")
        AppendLabel(oModule, "Field Aliases Applied", "ALIAS_APPLIED")
        AppendLabel(oModule, "Formatting Data", "FORMATTING_DATA")
        AppendLabel(oModule, "Data Formatted", "FORMATTED")
        AppendLabel(oModule, "Formulae Refreshed", "FORMULAE_REFRESHED")
        ' SAVING_OUTPUT, SAVED_FILE and SAVE_FAILED form a three-state set around one %1 value
        ' with no brackets, such as a path. With "C:\Out\Book.xlsx" they read "Saving
        ' C:\Out\Book.xlsx", "Saved C:\Out\Book.xlsx" and "Failed to Save C:\Out\Book.xlsx".
        AppendLabel(oModule, "Saving %1", "SAVING_OUTPUT")
        AppendLabel(oModule, "Naming Ranges", "NAMING_RANGES")
        AppendLabel(oModule, "Saved %1", "SAVED_FILE")

        AppendLabel(oModule, "Failed to Save %1", "SAVE_FAILED")
        AppendLabel(oModule, "Parameter Sheet Written", "PARAM_SHEET_WRITTEN")
        AppendLabel(oModule, "Links Refreshed", "LINKS_REFRESHED")
        ' %1 is the add-in name in brackets and %2 a status word after a space, so "Totals" and
        ' "Completed" give "Add-In: [Totals] Completed". POST_MACRO_STATUS below uses the same
        ' layout after "Macro:".
        AppendLabel(oModule, "Add-In: [%1] %2", "POST_ADDIN_STATUS")
        AppendLabel(oModule, "Post Hook Completed", "POST_HOOK_COMPLETE")
        AppendLabel(oModule, "Macro: [%1] %2", "POST_MACRO_STATUS")
        AppendLabel(oModule, "Data Ranges Named", "DATA_RANGES_NAMED")
        AppendLabel(oModule, "Refreshing Add-Ins Link", "REFRESHING_ADDINS")
        AppendLabel(oModule, "Refreshing Formulae", "REFRESHING_FORMULAE")
        AppendLabel(oModule, "Refreshing Links", "REFRESHING_LINKS")
        AppendLabel(oModule, "Rendering Data", "RENDERING_DATA")
        AppendLabel(oModule, "Report Audited", "REPORT_AUDITED")
        AppendLabel(oModule, "Report Saved", "REPORT_SAVED")
        ' RUNNING_POST_ADDIN and RUNNING_POST_MACROS put a space on both sides of the colon,
        ' unlike the status forms above. The in-progress and finished texts for one add-in
        ' therefore begin differently.
        AppendLabel(oModule, "Running Add-In : [%1]", "RUNNING_POST_ADDIN")
        AppendLabel(oModule, "Running Post Hook", "RUNNING_POST_HOOK")
        AppendLabel(oModule, "Running Macro : [%1]", "RUNNING_POST_MACROS")
        AppendLabel(oModule, "Saving Report", "SAVING_REPORT")
        AppendLabel(oModule, "Excel Properties Set", "SET_EXCEL_PROPS")
        AppendLabel(oModule, "Setting Excel Properties", "SETTING_EXCEL_PROPS")
        AppendLabel(oModule, "Setting WorkBook Properties", "SETTING_BOOK_PROPS")
        AppendLabel(oModule, "Writing WorkBook Summary Information", "WRITING_BOOK_SUMMARY")
        AppendLabel(oModule, "Writing Parameter Sheet", "WRITING_PARAM_SHEET")
        'Status messages for v7.4
        AppendLabel(oModule, "Post Report Run Completed", "POST_REPORT_RUN_COMPLETE")
        AppendLabel(oModule, "Running Post Report Run", "RUNNING_POST_REPORT_RUN")

        ' %1 comes first, as a prefix to "Error Rendering Data", so it reads as a name or code
        ' placed before the heading.
        AppendLabel(oModule, "%1 Error Rendering Data", "ERROR_RENDERING_HEAD")
        AppendLabel(oModule, "Problem Rendering Data into Excel", "PROBLEM_RENDERING_TO_XL")
        ' This text is a file name ending in .htm, not a sentence. Editing it changes a file name,
        ' not wording shown to a person.
        AppendLabel(oModule, "Common Report Execution Errors.htm", "REPORT_EXEC_ASSIST_PAGE")


        ' Four markers: %1, %2 and %3 are joined by dots into a three-part number, and %4 follows
        ' after " : Metabase Version ". With 1, 2, 3 and 4 it reads "Version 1.2.3 : Metabase
        ' Version 4". APP_VERSION_INFO below is the same text without the %4 part.
        AppendLabel(oModule, "Version %1.%2.%3 : Metabase Version %4", "APP_VERSION_INFO_AND_MB")
        AppendLabel(oModule, "Launch", "LAUNCH")
        AppendLabel(oModule, "Free License Mode", "FREE_LIC_MODE")
        AppendLabel(oModule, "Licensed To: %1", "LICENSED_TO")
        AppendLabel(oModule, "Version %1.%2.%3", "APP_VERSION_INFO")
        ' The same four markers, split over two lines. The first line is "Core Version : 1.2.3 "
        ' with a trailing space, then a line break, then "Metabase Version: 4". The colon spacing
        ' differs between the two lines.
        AppendLabel(oModule, "Core Version : %1.%2.%3 " & vbCrLf & "Metabase Version: %4", "CORE_VERSION_INFO")
        AppendLabel(oModule, "System Information Is Unavailable At This Time", "SYSINFO_UNAVAILABLE")
        AppendLabel(oModule, "Report Set Version : %1", "REPORT_SET_VERSION")
        AppendLabel(oModule, "Please select a user", "SELECT_USER")
        AppendLabel(oModule, "Please select a license type", "SELECT_LIC_TYPE")
        AppendLabel(oModule, "Select User", "SELECT_USER_CAPTION")
        AppendLabel(oModule, "Select License Type", "SELECT_LIC_TYPE_CAPTION")
        AppendLabel(oModule, "Add license", "MODE_ADD_LIC")
        AppendLabel(oModule, "Change license", "MODE_CHANGE_LIC")
        ' %1 and %2 are joined by " - " on the last line, after a blank line. With 5 and "Access
        ' denied" that line reads "The error was 5 - Access denied".
        AppendLabel(oModule, "An error occurred." & vbCrLf & vbCrLf & "The error was %1 - %2", "FRIENDLY_ERROR")
        AppendLabel(oModule, "Help file %1 does not exist", "HELP_FILE_NOT_EXIST")
        AppendLabel(oModule, "Please select database type", "SELECT_DB_TYPE")
        AppendLabel(oModule, "Please select company", "SELECT_COMPANY")
        ' %1 closes the sentence with no brackets or end mark, so a company name with spaces runs
        ' straight into it.
        AppendLabel(oModule, "User invalid on company %1", "USER_INVALID_IN_CO")


        AppendLabel(oModule, "Please enter a name for this new connection.", "ENTER_CON_NAME")
        AppendLabel(oModule, "No Name Specified", "NO_NAME")
        AppendLabel(oModule, "Auto Connect Details", "AUTO_CON_DET")
        AppendLabel(oModule, "Code/ID", "CODE_ID_COMBO")
        ' %1 is followed by five dots, so "Saving" gives "Busy : Saving.....".
        AppendLabel(oModule, "Busy : %1.....", "BUSY_STATUS")
        AppendLabel(oModule, "Please specify the folder that holds your Pastel DDF files.", "PAS_DDF_LOC_PROMPT")
        AppendLabel(oModule, "Please specify the folder that holds your Pastel Company DAT files.", "PAS_CO_DAT_LOC_PROMPT")
        AppendLabel(oModule, "Creating Pervasive Database Name...", "CREATING_PVS_DB")
        AppendLabel(oModule, "Please re-run the report.", "RE_RUN_REPORT")
        AppendLabel(oModule, "Successfully Create Data Link", "SUCCESS_CREATE_DATA_LINK")
        ' Lower-case phrases with no ending punctuation, so they read as fragments placed inside
        ' another sentence, such as the "you are %1" slot of the first-access question near the
        ' top. Capitalising them would put a capital letter mid-sentence.
        AppendLabel(oModule, "accessing the data", "ACCESSING_DATA_FUNC")
        AppendLabel(oModule, "running a report", "RUNNING_REPORT_FUNC")

        'Dashboard test prompts
        AppendLabel(oModule, "Select Report Repository (MetaData) Folder", "SELECT_REPOS_FOLDER")
        ' ASK_FOR_SELECTION here and REQ_MAKE_SELECTION further down differ only by the final full
        ' stop, and each key keeps its own copy.
        AppendLabel(oModule, "Please make a selection.", "ASK_FOR_SELECTION")
        AppendLabel(oModule, "No item selected", "NO_ITEM_SELECTED")
        AppendLabel(oModule, "No Data Returned", "NO_DATA_RETURNED")
        AppendLabel(oModule, "No Target SQL specified", "ASRT_NO_TARGET_SQL")
        ' This entry gives the target count as %1 and the source count as %2, while the next entry
        ' gives them the other way round. With 4 target and 5 source fields this one reads "There
        ' are 4 fields in the Target SELECT statement and 5 source fields specified for the Data
        ' Pump." The counts must go in the order each text names them.
        AppendLabel(oModule, "Too few Target Fields. There are %1 fields in the Target SELECT statement and %2 source fields specified for the Data Pump.", "ASRT_TOO_FEW_TARGET_FIELDS")
        ' Mirror of the entry above, with the roles of %1 and %2 swapped: %1 counts source fields
        ' and %2 target fields. With 3 source and 4 target fields it reads "There are 3 source
        ' fields specified for the Data Pump and 4 fields in the Target SELECT statement."
        AppendLabel(oModule, "Too few Source Fields. There are %1 source fields specified for the Data Pump and %2 fields in the Target SELECT statement.", "ASRT_TOO_FEW_SOURCE_FIELDS")
        ' %1 is the key name in brackets. NOT_FOUND_FOR_REPLACE on the next line also opens with
        ' its value in brackets.
        AppendLabel(oModule, "The Unique Key [%1] does not exist in the Target SQL SELECT statement.", "ASRT_UNIQ_KEY_NOT_IN_TARGET")
        AppendLabel(oModule, "[%1] not found in the container for the specified replace options.", "NOT_FOUND_FOR_REPLACE")
        ' %1 sits between "all the" and "functions", so it takes a name used as an adjective.
        ' HEAD_MISSING_DLL-style title text follows on the next line under its own key.
        AppendLabel(oModule, "This workstation is either missing OBVOLOR.DLL or running an old version. To ensure that all the %1 functions are working correctly please update the workstation with a newer version.", "MISSING_OBVOLOR_DLL")
        AppendLabel(oModule, "Old or Missing OBVOLOR.DLL", "HEAD_MISSING_OBVOLOR_DLL")
        ' STATE_EXECUTING and STATE_EXECUTE are two captions for one state. The busy form ends
        ' with three dots and the idle form has none.
        AppendLabel(oModule, "Executing...", "STATE_EXECUTING")
        AppendLabel(oModule, "Execute", "STATE_EXECUTE")
        AppendLabel(oModule, "SQL Executed Ok", "SQL_EXEC_OK")
        AppendLabel(oModule, "SQL Debug", "HEAD_SQL_DEBUG")
        AppendLabel(oModule, "Connection : [%1]", "CONN_NAME")
        ' "%1 : SQL Query" and SQL_QUERY_FILE_NAME further down share the same lead-in. The second
        ' adds %2 in brackets, so "Sales" and "q.sql" give "Sales : SQL Query - [q.sql]".
        AppendLabel(oModule, "%1 : SQL Query", "SQL_QUERY_HEAD")
        AppendLabel(oModule, "Save", "HEAD_SAVE")
        AppendLabel(oModule, "Select a Query File", "SELECT_QUERY_FILE")
        AppendLabel(oModule, "SQL Query", "SQL_QUERY")
        AppendLabel(oModule, "Save Query File As", "SAVE_QUERY_AS")
        AppendLabel(oModule, "Untitled", "UNTITLED")
        AppendLabel(oModule, "Data Rendering Engine", "DATA_RENDER_ENG")
        ' %1 is a count before "Rows", with no singular form, so 1 gives "1 Rows".
        AppendLabel(oModule, "%1 Rows", "ROW_COUNT")
        AppendLabel(oModule, "%1 : SQL Query - [%2]", "SQL_QUERY_FILE_NAME")
        AppendLabel(oModule, "Choose Publish Fields", "CHOOSE_PUBLISH_FIELDS")
        AppendLabel(oModule, "Choose Display Field", "CHOOSE_DISPLAY_FIELDS")
        AppendLabel(oModule, "Choose Measure Fields", "CHOOSE_MEASURE_FIELDS")
        ' %1 follows "Choose" directly. The lower-case plural phrases such as OBJ_ROW_DIMS read
        ' naturally there, as in "Choose row dimensions".
        AppendLabel(oModule, "Choose %1", "CHOOSE_OBJECT")
        AppendLabel(oModule, "Please make a selection", "REQ_MAKE_SELECTION")
        ' Two paragraphs separated by a blank line. The second names the Next button, so the
        ' wording assumes a wizard with that button.
        AppendLabel(oModule, "The installation wizard is now ready to carry out the selected installation steps." & vbCrLf & vbCrLf & "Press Next to continue with the install.", "INSTALL_WIZ_READY")

        ' The braces are literal characters here, not a format marker. With 1, 2 and 3 the text
        ' reads "{Version 1.2.3}", and only the %-numbered markers stand for values.
        AppendLabel(oModule, "{Version %1.%2.%3}", "MDI_VER_CAP")
        AppendLabel(oModule, "[Evaluation License]", "MDI_EVAL_LIC")
        ' The CAP_ keys hold column captions of one or two words. "Name" and "Type" also appear
        ' under other keys further down, each as its own copy.
        AppendLabel(oModule, "ID", "CAP_ID")
        AppendLabel(oModule, "Name", "CAP_NAME")
        AppendLabel(oModule, "Value", "CAP_VALUE")
        AppendLabel(oModule, "Current Value", "CAP_CURR_VALUE")
        AppendLabel(oModule, "Type", "CAP_TYPE")
        AppendLabel(oModule, "Type ID", "CAP_TYPE_ID")
        AppendLabel(oModule, "Launch Time", "CAP_LAUNCH_TIME")
        AppendLabel(oModule, "Run Time", "CAP_RUN_TIME")
        AppendLabel(oModule, "Proc Handle", "CAP_PROC_HANDLE")
        AppendLabel(oModule, "Exit Code", "CAP_EXIT_CODE")


        'Process Monitor Display Form
        AppendLabel(oModule, "There are still Reports running. Please allow these to complete or terminate them using the Process Monitor before quitting.", "REPORT_STILL_RUNNING")
        AppendLabel(oModule, "Reports still running", "HEAD_REPORT_STILL_RUNNING")
        ' %1 opens the sentence and names what could not be terminated, followed by a blank line
        ' and a question. A Yes answer asks for the entry to be removed.
        AppendLabel(oModule, "%1 could not be terminated." & vbCrLf & vbCrLf & "It is possible that the process was ended from task manager and is no longer under the control of the process monitor. Would you like to remove it?", "COULD_NOT_KILL_PROC")
        AppendLabel(oModule, "Terminate Failed", "HEAD_TERMINATE_FAIL")

        ' Short names of file kinds, with no extension or pattern in the text.
        AppendLabel(oModule, "Excel Workbook", "EXCEL_WRKBOOK")
        AppendLabel(oModule, "Excel Template", "EXCEL_TEMPLATE")
        AppendLabel(oModule, "All Files", "ALL_FILES")
        AppendLabel(oModule, "Cube Files", "CUBE_FILES")
        AppendLabel(oModule, "Runtime Viewer Files", "RUNTIME_VWR_FILES")
        AppendLabel(oModule, "Transform Files", "TRANSFORM_FILES")
        AppendLabel(oModule, "Metabase Update Files", "METABASE_UPD_FILES")
        AppendLabel(oModule, "Metabase Script Files", "METABASE_SCRIPT_FILES")

        'Graphical Labels
        AppendLabel(oModule, "Server", "OBJ_SERVER")
        ' OBJ_ captions for single fields and objects, one to three words each. OBJ_USER_ID and
        ' OBJ_PASSWORD sit beside OBJ_SERVER and OBJ_CATALOG as the parts of a connection.
        AppendLabel(oModule, "Catalog", "OBJ_CATALOG")
        AppendLabel(oModule, "User ID", "OBJ_USER_ID")
        AppendLabel(oModule, "Password", "OBJ_PASSWORD")
        AppendLabel(oModule, "Object", "OBJ_OBJECT")
        AppendLabel(oModule, "Columns", "OBJ_COLUMNS")
        AppendLabel(oModule, "Column Fields", "OBJ_COLUMN_FIELDS")
        AppendLabel(oModule, "Filter Fields", "OBJ_FILTER_FIELDS")
        AppendLabel(oModule, "Sort Fields", "OBJ_SORTS")
        AppendLabel(oModule, "Comparison Method", "OBJ_COMPARISON_METHOD")
        AppendLabel(oModule, "Aggregate Function", "OBJ_AGGS")
        AppendLabel(oModule, "Applied Filters", "OBJ_FILTS")
        AppendLabel(oModule, "Operator", "OBJ_OPS")
        AppendLabel(oModule, "Comparison", "OBJ_COMPARATOR")
        AppendLabel(oModule, "Parameter", "OBJ_PARAM")
        AppendLabel(oModule, "Default", "OBJ_DEF")

        AppendLabel(oModule, "Aggregate Filter", "OBJ_AGG_FILT")
        ' OBJ_NAME holds the same "Name" text as CAP_NAME and REPORT_NAME_PROPERTY_LABEL. Each key
        ' carries its own copy.
        AppendLabel(oModule, "Name", "OBJ_NAME")
        AppendLabel(oModule, "Snap In", "OBJ_SNAPIN")
        AppendLabel(oModule, "Report Manager", "OBJ_REPORT_MANAGER")
        AppendLabel(oModule, "OLAP Manager", "OBJ_OLAP_MANAGER")
        AppendLabel(oModule, "Administrator", "OBJ_ADMIN_TOOL")
        AppendLabel(oModule, "Analysis", "OBJ_ANALYSIS")
        AppendLabel(oModule, "Properties", "OBJ_PROPERTIES")
        AppendLabel(oModule, "Connector", "OBJ_CONNECTOR")
        ' %1 is joined to "PR" inside the pattern, so the value supplies the end of the extension:
        ' "X" gives "Report Run Shortcut File (*.PRX)". STAT_CREATE_PR_FILE further down joins %1
        ' to PR the same way.
        AppendLabel(oModule, "Report Run Shortcut File (*.PR%1)", "OBJ_PR_FILE")
        AppendLabel(oModule, "Report", "OBJ_REPORT")
        AppendLabel(oModule, "Cube Definition", "OBJ_CUBE_DEF")
        ' The report kinds appear here in the singular, while OBJ_DATALESS_REPORTS and
        ' OBJ_SUBQUERY_REPORTS further down hold the plural forms under separate keys.
        AppendLabel(oModule, "Dataless Report", "OBJ_DATALESS_REPORT")
        AppendLabel(oModule, "Sub Query Report", "OBJ_SUBQUERY_REPORT")
        AppendLabel(oModule, "Union Report", "OBJ_UNION_REPORT")
        AppendLabel(oModule, "Cube Report", "OBJ_CUBE_REPORT")

        AppendLabel(oModule, "Cube", "OBJ_CUBE")
        AppendLabel(oModule, "Excel File Link", "OBJ_XL_FILE_LINK")
        AppendLabel(oModule, "ETL Unit", "OBJ_ETL_UNIT")
        AppendLabel(oModule, "Data Pump", "OBJ_ETL_DATA_PUMP")
        AppendLabel(oModule, "SQL Action Script", "OBJ_ETL_ACTION_SCRIPT")
        AppendLabel(oModule, "ETL Package", "OBJ_ETL_PACKAGE")
        AppendLabel(oModule, "Database Snapshot", "OBJ_ETL_DB_SNAPSHOT")
        AppendLabel(oModule, "XML Extract for Fusion Charts", "OBJ_FUSION_XML_REPORT")
        AppendLabel(oModule, "Fusion Chart Report", "OBJ_FUSION_HTML_REPORT")
        AppendLabel(oModule, "ETL Manager", "OBJ_ETL_MANAGER")
        ' Lower-case plural phrases with no punctuation, read as fragments inside a longer
        ' sentence such as CHOOSE_OBJECT's "Choose %1".
        AppendLabel(oModule, "row dimensions", "OBJ_ROW_DIMS")
        AppendLabel(oModule, "column dimensions", "OBJ_COL_DIMS")
        AppendLabel(oModule, "measures", "OBJ_MEASURES")
        AppendLabel(oModule, "cube dimensions", "OBJ_CUBE_DIMS")
        AppendLabel(oModule, "cube measures", "OBJ_CUBE_MEASURES")
        AppendLabel(oModule, "page dimensions", "OBJ_PAGE_DIMS")

        AppendLabel(oModule, "Connection", "OBJ_CONNECTION")
        AppendLabel(oModule, "Connection Type", "OBJ_CONNECTION_TYPE")
        AppendLabel(oModule, "Container", "OBJ_CONTAINER")
        AppendLabel(oModule, "Data Container", "OBJ_DATA_CONTAINER")
        AppendLabel(oModule, "Expression", "OBJ_EXPRESSION")
        AppendLabel(oModule, "Excel Expression", "OBJ_XL_EXPRESSION")
        AppendLabel(oModule, "Standard Report", "OBJ_STD_REPORT")
        AppendLabel(oModule, "Folder", "OBJ_FOLDER")
        AppendLabel(oModule, "OLAP Folder", "OBJ_OLAP_FOLDER")

        ' %1 follows "Group" with a space and no brackets, so a number such as 2 gives "Report
        ' Entity Type Group 2".
        AppendLabel(oModule, "Report Entity Type Group %1", "OBJ_REP_ENT_TYPE_GROUP")
        AppendLabel(oModule, "MetaBase Update", "OBJ_METABASE_UPDATE")
        AppendLabel(oModule, "Auto Connection System", "OBJ_AUTO_CONN_SYSTEM")
        AppendLabel(oModule, "Excel Genie", "OBJ_EXCEL_GENIE")
        AppendLabel(oModule, "Report Designer", "OBJ_REPORT_DESIGNER")
        AppendLabel(oModule, "Report Instance", "OBJ_REPORT_INSTANCE")
        AppendLabel(oModule, "Comparison Operator", "OBJ_COMP_OPERATOR")
        AppendLabel(oModule, "Picklist Entry", "OBJ_PICKLIST_ENTRY")

        ' System and application variables each have a singular and a plural key, and the plural
        ' keys carry PLURAL after OBJ_.
        AppendLabel(oModule, "System Variable", "OBJ_SYS_VAR")
        AppendLabel(oModule, "System Variables", "OBJ_PLURAL_SYS_VAR")
        AppendLabel(oModule, "Application Variable", "OBJ_APP_VAR")
        AppendLabel(oModule, "Application Variables", "OBJ_PLURAL_APP_VAR")
        AppendLabel(oModule, "Source Data Container", "OBJ_SOURCE_DATA_CONTAINER")
        AppendLabel(oModule, "Column", "OBJ_COLUMN")
        AppendLabel(oModule, "Data Filter", "OBJ_DATA_FILTER")
        AppendLabel(oModule, "Parameter", "OBJ_PARAMETER")
        AppendLabel(oModule, "Sort Field", "OBJ_SORT_FIELD")
        AppendLabel(oModule, "Aggregate Data Filter", "OBJ_AGGREGATE_DATA_FILTER")
        AppendLabel(oModule, "Aggregate Data Parameter", "OBJ_AGGREGATE_DATA_PARAMETER")
        AppendLabel(oModule, "Union Sub Report Link", "OBJ_UNION_SUB_REPORT_LINK")
        AppendLabel(oModule, "Package ETL Unit Link", "OBJ_PACKAGE_ETL_UNIT_LINK")
        AppendLabel(oModule, "Dimension", "OBJ_DIMENSION")
        AppendLabel(oModule, "Row Dimension", "OBJ_ROW_DIMENSION")
        AppendLabel(oModule, "Column Dimension", "OBJ_COL_DIMENSION")
        AppendLabel(oModule, "Page Dimension", "OBJ_PAGE_DIMENSION")
        AppendLabel(oModule, "Measure", "OBJ_MEASURE")
        AppendLabel(oModule, "Level", "OBJ_LEVEL")
        ' "[None]" carries its own brackets as part of the text, unlike the aggregate function
        ' names that follow it.
        AppendLabel(oModule, "[None]", "OBJ_AGG_NONE")
        AppendLabel(oModule, "Average", "OBJ_AGG_AVG")
        AppendLabel(oModule, "Count", "OBJ_AGG_COUNT")
        AppendLabel(oModule, "Maximum", "OBJ_AGG_MAX")

        AppendLabel(oModule, "Minimum", "OBJ_AGG_MIN")
        AppendLabel(oModule, "Sum", "OBJ_AGG_SUM")
        ' One caption per comparison operator, each under an OBJ_OP_ key. The negated forms repeat
        ' the positive wording with "Not", as in "Is Like" and "Is Not Like", and each has a key
        ' of its own.
        AppendLabel(oModule, "Equal To", "OBJ_OP_EQ_TO")
        AppendLabel(oModule, "Greater Than", "OBJ_OP_GREATER_THAN")
        AppendLabel(oModule, "Less Than", "OBJ_OP_LESS_THAN")
        AppendLabel(oModule, "Less Than Or Equal To", "OBJ_OP_LESS_THAN_OR_EQUAL")
        AppendLabel(oModule, "Greater Than Or Equal To", "OBJ_OP_GREATER_THAN_OR_EQUAL")
        AppendLabel(oModule, "Is Like", "OBJ_OP_IS_LIKE")
        AppendLabel(oModule, "Not Equal To", "OBJ_OP_NOT_EQUAL_TO")
        AppendLabel(oModule, "Begins With", "OBJ_OP_BEGINS_WITH")
        AppendLabel(oModule, "Ends With", "OBJ_OP_ENDS_WITH")
        AppendLabel(oModule, "Contains", "OBJ_OP_CONTAINS")
        AppendLabel(oModule, "Does Not Begin With", "OBJ_OP_NOT_BEGINS_WITH")
        AppendLabel(oModule, "Does Not End With", "OBJ_OP_NOT_ENDS_WITH")
        AppendLabel(oModule, "Does Not Contain", "OBJ_OP_NOT_CONTAINS")
        AppendLabel(oModule, "Is Null", "OBJ_OP_IS_NULL")
        AppendLabel(oModule, "Is Not Null", "OBJ_OP_IS_NOT_NULL")
        AppendLabel(oModule, "Is Not Like", "OBJ_OP_IS_NOT_LIKE")
        AppendLabel(oModule, "Is In", "OBJ_OP_IS_IN")
        AppendLabel(oModule, "Is Not In", "OBJ_OP_IS_NOT_IN")
        ' The sub-query and parallel-query operators come in positive and negated pairs, worded
        ' the same way as the simpler operators above.
        AppendLabel(oModule, "Is In Sub-Query", "OBJ_OP_IS_IN_SUB_QUERY")
        AppendLabel(oModule, "Is Not In Sub-Query", "OBJ_OP_IS_NOT_IN_SUB_QUERY")
        AppendLabel(oModule, "Is In Parallel Query", "OBJ_OP_IS_IN_PARALLEL_QUERY")
        AppendLabel(oModule, "Is Not In Parallel Query", "OBJ_OP_IS_NOT_IN_PARALLEL_QUERY")
        ' Short captions for the container kinds. Each has a longer _DET form below that begins
        ' with the same caption and adds an explanation.
        AppendLabel(oModule, "Table", "OBJ_TABLE")
        AppendLabel(oModule, "Join", "OBJ_JOIN")
        AppendLabel(oModule, "View", "OBJ_VIEW")
        AppendLabel(oModule, "Graphical Join", "OBJ_GRAPHICAL_JOIN")
        AppendLabel(oModule, "Stored Procedure", "OBJ_STORED_PROC")
        AppendLabel(oModule, "SQL Query", "OBJ_SQL_QUERY")
        ' Each _DET text starts with the caption of its short key, then " - " and a sentence, so
        ' OBJ_TABLE "Table" becomes "Table - You want data from a single table". Renaming a short
        ' caption leaves its _DET text starting with the old words until that text is edited too.
        ' OBJ_JOIN_DET begins "SQL Join" while OBJ_JOIN is "Join".
        AppendLabel(oModule, "Table - You want data from a single table", "OBJ_TABLE_DET")
        AppendLabel(oModule, "SQL Join - You want to specify tables through a manual SQL join", "OBJ_JOIN_DET")
        AppendLabel(oModule, "View - You want data from an existing database View (or Query)", "OBJ_VIEW_DET")
        AppendLabel(oModule, "Graphical Join - You want to specify tables and joins Graphically", "OBJ_GRAPHICAL_JOIN_DET")
        AppendLabel(oModule, "Stored Procedure - You want the data to come from a database Stored Procedure", "OBJ_STORED_PROC_DET")
        AppendLabel(oModule, "SQL Query - You want to use a free text SQL command", "OBJ_SQL_QUERY_DET")
        ' Short captions for the four expression kinds, matching the kinds named in D_EXPR near
        ' the top of the method.
        AppendLabel(oModule, "Data Field", "OBJ_DATA_FIELD")
        AppendLabel(oModule, "SQL Expression", "OBJ_SQL_EXPR")
        AppendLabel(oModule, "Excel Formula", "OBJ_XL_FORMULA")
        AppendLabel(oModule, "Pass Through Variable", "OBJ_PASS_TH_VAR")
        AppendLabel(oModule, "Pass Through Variable Expression", "OBJ_PASS_TH_VAR_EXPR")
        ' Same caption-and-explanation pattern for the expression kinds. "Data Field" becomes
        ' "Data Field(s) - A field(s) from a table", and the other three _DET texts start with
        ' their short caption word for word.
        AppendLabel(oModule, "Data Field(s) - A field(s) from a table", "OBJ_DATA_FIELD_DET")
        AppendLabel(oModule, "SQL Expression - A user defined combination of Data fields and SQL Functions/Syntax", "OBJ_SQL_EXPR_DET")
        AppendLabel(oModule, "Excel Formula - A user defined combination of Expression Names and Excel Formulae", "OBJ_XL_FORMULA_DET")
        AppendLabel(oModule, "Pass Through Variable - A defined expression that can be used as a Pass Through Variable.", "OBJ_PASS_TH_VAR_DET")
        ' Nine SQL style captions, each starting "Style n -" with n from 1 to 9, matching the
        ' number at the end of the key. The number is fixed wording in the text, so changing keys
        ' does not renumber the captions.
        AppendLabel(oModule, "Style 1 - New Join Syntax, [] delimiters", "OBJ_SQL_STYLE_1")
        AppendLabel(oModule, "Style 2 - Old Join Syntax, *= Outer Join Style", "OBJ_SQL_STYLE_2")
        ' Doubled quotes inside a literal stand for one quote character each, so this text shows
        ' as: Style 3 - New Join Syntax, " " delimiters. STYLE_6 and STYLE_8 write their quote
        ' delimiters the same way.
        AppendLabel(oModule, "Style 3 - New Join Syntax, "" "" delimiters", "OBJ_SQL_STYLE_3")
        AppendLabel(oModule, "Style 4 - New Join Syntax, no delimiters", "OBJ_SQL_STYLE_4")
        AppendLabel(oModule, "Style 5 - PL/SQL Syntax", "OBJ_SQL_STYLE_5")
        AppendLabel(oModule, "Style 6 - Old Join Syntax, "" "" delimiters, + suffix for Outer Joins", "OBJ_SQL_STYLE_6")
        AppendLabel(oModule, "Style 7 - Old Join Syntax, [] delimiters, *= Outer Join Style", "OBJ_SQL_STYLE_7")
        AppendLabel(oModule, "Style 8 - Old Join Syntax, "" "" delimiters, (+) suffix for Outer Joins", "OBJ_SQL_STYLE_8")
        AppendLabel(oModule, "Style 9 - ODBC Escape Sequence Syntax", "OBJ_SQL_STYLE_9")
        AppendLabel(oModule, "Add-In Function", "OBJ_ADD_IN_FUNC")
        AppendLabel(oModule, "Data-less Reports", "OBJ_DATALESS_REPORTS")
        AppendLabel(oModule, "Sub Query Reports", "OBJ_SUBQUERY_REPORTS")
        AppendLabel(oModule, "Reports", "OBJ_NORMAL_REPORTS")
        AppendLabel(oModule, "Repository Path", "OBJ_REPOS_PATH")
        AppendLabel(oModule, "Repository CAB", "OBJ_REPOS_CAB")
        AppendLabel(oModule, "Templates CAB", "OBJ_TEMPLATES_CAB")
        AppendLabel(oModule, "Licensing Details", "OBJ_LIC_DETAILS")
        AppendLabel(oModule, "Feature Support", "OBJ_FEATURE_SUPPORT")
        AppendLabel(oModule, "Direct Query Tool", "OBJ_DIRECT_QUERY")
        AppendLabel(oModule, "Report IP Protection", "OBJ_REP_IP_PROTECTION")
        AppendLabel(oModule, "Company Tenanted Repository", "OBJ_CO_TENANTED_REPOS")
        AppendLabel(oModule, "Licensed To", "OBJ_LICENSED_TO")
        ' %1 comes before "Serialization System", so the value is a name used as a prefix.
        AppendLabel(oModule, "%1 Serialization System", "OBJ_SERIALISATION_SYSTEM")
        AppendLabel(oModule, "Partner Details", "OBJ_PARTNER_DETAILS")
        AppendLabel(oModule, "Integration Partner", "OBJ_INTEGRATION_PARTNER")
        AppendLabel(oModule, "Developer Key", "OBJ_INTEGRATION_DEV_KEY")
        AppendLabel(oModule, "Integrated Product", "OBJ_INTEGRATED_PRODUCT")
        AppendLabel(oModule, "Company", "OBJ_COMPANY")
        AppendLabel(oModule, "Working Set", "OBJ_WORKING_SET")
        AppendLabel(oModule, "System Package Type", "OBJ_SYS_PACK_TYPE")
        AppendLabel(oModule, "Log File", "OBJ_LOG_FILE")
        AppendLabel(oModule, "Handshake Pin Code", "OBJ_HANDSHAKE_PIN_CODE")
        AppendLabel(oModule, "Pivot Table", "OBJ_PIVOT_TABLE")
        AppendLabel(oModule, "Pivot Tables", "OBJ_PLURAL_PIVOT_TABLE")
        ' %1 is the name of the original, so "Sales" gives "Copy of Sales".
        AppendLabel(oModule, "Copy of %1", "OBJ_COPY_OF")

        AppendLabel(oModule, "Messages", "OBJ_MESSAGES")
        AppendLabel(oModule, "Prompts", "OBJ_PROMPTS")
        AppendLabel(oModule, "Labels", "OBJ_LABELS")
        AppendLabel(oModule, "Errors", "OBJ_ERRORS")
        ' %1 follows " : ", so a level of 2 gives "Report User Level : 2". The maintenance-level
        ' text on the next line has the same layout.
        AppendLabel(oModule, "Report User Level : %1", "OBJ_REP_USER_LEVEL")
        AppendLabel(oModule, "Report Maitenance Level : %1", "OBJ_REP_MAINT_LEVEL")

        ' STATE_YES, STATE_NO, STATE_AND and STATE_OR are upper case. The _LCASE pair below holds
        ' "Yes" and "No" in mixed case for places that need that form.
        AppendLabel(oModule, "YES", "STATE_YES")
        AppendLabel(oModule, "NO", "STATE_NO")
        AppendLabel(oModule, "AND", "STATE_AND")
        AppendLabel(oModule, "OR", "STATE_OR")
        AppendLabel(oModule, "Yes", "STATE_YES_LCASE")
        AppendLabel(oModule, "No", "STATE_NO_LCASE")

        'Dashboard open file prompts
        AppendLabel(oModule, "Select %1", "PROMPT_SELECT_OBJECT")
        ' PROMPT_SELECT_ captions for file and source pickers, each starting "Select" with no end
        ' mark.
        AppendLabel(oModule, "Select a Binary File", "PROMPT_SELECT_BIN_FILE")
        AppendLabel(oModule, "Select a Picture File", "PROMPT_SELECT_PIC_FILE")
        AppendLabel(oModule, "Select Folder", "PROMPT_SELECT_DIR")
        AppendLabel(oModule, "Select File", "PROMPT_SELECT_FILE")
        AppendLabel(oModule, "Select a Template", "PROMPT_SELECT_TEMPLATE")
        AppendLabel(oModule, "Select DSN", "PROMPT_SELECT_DSN")
        AppendLabel(oModule, "Select ODBC Driver", "PROMPT_SELECT_ODBC_DRIVER")


        AppendLabel(oModule, "Select the Container Type", "PROMPT_SELECT_CON_TYPE")
        AppendLabel(oModule, "Specify Template Name", "PROMPT_SPECIFY_TEMPLATE_NAME")
        ' The text names the two answers itself: Yes picks a new template name and No keeps
        ' sharing the template, so the wording assumes a dialog with those two buttons.
        AppendLabel(oModule, "The template name you have specified is also being used by other reports. Would you like to specify a new name for the template. If so Choose Yes (Recommended). To have this report share a template with the other reports choose No.", "PROMPT_SPECIFY_NEW_TEMPLATE_NAME")
        AppendLabel(oModule, "Select Pivot Table Fields", "PROMPT_SELECT_PIV_FLDS")
        ' The detail text warns against fields used in manual groupings. It pairs with the
        ' PROMPT_SELECT_PIV_FLDS title on the line above.
        AppendLabel(oModule, "Please select the Pivot Fields that you would like cleared. Do not select Pivot Fields used as/in Manual Pivot Groupings.", "PROMPT_SELECT_PIV_FLDS_DETAIL")
        AppendLabel(oModule, "Enter a name for the Pick List Entry.", "PROMPT_NAME_PICK_ENTRY")
        AppendLabel(oModule, "Select Execution Mode", "PROMPT_SELECT_EXEC_MODE")
        AppendLabel(oModule, "Select Report Data Output Mode", "PROMPT_SELECT_REP_OUT_MODE")
        AppendLabel(oModule, "Select Units to include in Package", "PROMPT_SELECT_UNITS_FOR_ETL_PACK")
        AppendLabel(oModule, "Select Reports to include in Union", "PROMPT_SELECT_REPS_FOR_UNION")
        AppendLabel(oModule, "Select function to perform on the Measure", "PROMPT_SELECT_FUNC_FOR_MEASURE")


        AppendLabel(oModule, "Select Data Container", "PROMPT_SELECT_DATA_CONTAINER")
        AppendLabel(oModule, "Select the Expression Type to Add", "PROMPT_SELECT_EXPR_TYPE")
        AppendLabel(oModule, "Enter Comparison Value", "PROMPT_COMPARISON_VALUE")
        AppendLabel(oModule, "Enter an Optional Default for the Parameter", "PROMPT_OPTIONAL_DEFAULT")
        AppendLabel(oModule, "Enter the Company to create the Pin Code for", "PROMPT_ENTER_CO_FOR_PIN")
        AppendLabel(oModule, "Please note the company name is case sensitive and must match exactly with the company's Serialization Details for the unlock operation to be successful.", "PROMPT_ENTER_CO_FOR_PIN_DETAIL")
        AppendLabel(oModule, "Enter the Unlock Pin Code", "PROMPT_ENTER_UNLOCK_PIN_CODE")
        AppendLabel(oModule, "Enter a Code for the Pass Through Variable", "PROMPT_ENTER_PASS_TH_VAR_CODE")
        ' The text states the rule for pass-through codes, which must start and end with @, as in
        ' its own example @PARAM1@. ERR_PASS_TH_CODE_FORMAT further down is the short error for
        ' the same rule. The text ends with a trailing space.
        AppendLabel(oModule, "The Pass Through Variable Code must be a unique code beginning and ending with an @ character (e.g. @PARAM1@) ", "PROMPT_ENTER_PASS_TH_VAR_CODE_DETAIL")
        AppendLabel(oModule, "Enter the Excel Formula", "PROMPT_ENTER_XL_FORMULA")
        ' Tells the user to replace spaces with underscores when naming expressions in a formula,
        ' so an expression called "Net Sales" is written Net_Sales.
        AppendLabel(oModule, "Note to refer to other expressions in the formula use the expression names and replace spaces with underscore characters.", "PROMPT_ENTER_XL_FORMULA_DETAIL")
        AppendLabel(oModule, "Enter the SQL Text for the Expression", "PROMPT_ENTER_SQL_TEXT_FOR_EXPR")


        AppendLabel(oModule, "This Function can clear out cached Pivot Fields Items from your Templates Pivot Tables. Please select the Pivot Table(s) that you would like cleared. Please note that this can be time consuming.", "PROMPT_SCRUB_TEMPLATE_DETAIL")
        ' Three answers for a renamed template. The first and third both give a new name and
        ' differ only in whether the old template file is deleted when no other report uses it.
        AppendLabel(oModule, "Assign new name and delete old template if unused by other reports (Recommended).", "PROMPT_TEMPLATE_NEW_AND_DEL_OLD")
        AppendLabel(oModule, "Keep the original Template Name", "PROMPT_TEMPLATE_KEEP_ORIG")
        AppendLabel(oModule, "Assign new name and leave the old template on disc even if it is unused.", "PROMPT_TEMPLATE_NEW_AND_KEEP_OLD")
        'Template options
        AppendLabel(oModule, "Select option for the report's template", "HEAD_PROMPT_TEMPLATE")
        ' The two answers for a missing template, titled by HEAD_PROMPT_TEMPLATE_MISSING and
        ' introduced by HEAD_PROMPT_TEMPLATE_MISSING_ACTION below.
        AppendLabel(oModule, "Clear the output template for this report (recommended).", "PROMPT_TEMPLATE_CLEAR_OUTPUT")
        AppendLabel(oModule, "Keep the report pointing to a non existent template.", "PROMPT_TEMPLATE_KEEP_NON_EXIST")
        AppendLabel(oModule, "Missing template", "HEAD_PROMPT_TEMPLATE_MISSING")
        AppendLabel(oModule, "The report's template does not exist. What action would you like to perform.", "HEAD_PROMPT_TEMPLATE_MISSING_ACTION")
        AppendLabel(oModule, "The template file already exist. Please specify a new name", "PROMPT_TEMPLATE_ALREADY_EXISTS")
        AppendLabel(oModule, "Delete the template if not used by other reports (Recommended).", "PROMPT_TEMPLATE_DELETE")
        AppendLabel(oModule, "Keep the Template regardless of whether it is still used", "PROMPT_TEMPLATE_RETAIN")
        ' Same text as HEAD_PROMPT_TEMPLATE above, held again under this key as the title for the
        ' delete-or-keep answers on the two lines before it.
        AppendLabel(oModule, "Select option for the report's template", "HEAD_PROMPT_TEMPLATE_RETAIN_DELETE")

        'Dashboard open file prompt captions
        AppendLabel(oModule, "Missing File", "HEAD_MISSING_FILE")
        AppendLabel(oModule, "Missing Source Container", "HEAD_MISSING_CONTAINER")
        AppendLabel(oModule, "Container Unlock Pin Code", "HEAD_CONTAINER_UNLOCK_PIN")

        AppendLabel(oModule, "Select MYOB ODBC Driver", "PROMPT_SELECT_MYOB_DRIVER")
        AppendLabel(oModule, "Select a valid value", "PROMPT_SELECT_TEXT_FILE_VALUE")


        'Dashboard database details
        AppendLabel(oModule, "Select PVS Database Name", "PROMPT_SELECT_PVS_DB")
        AppendLabel(oModule, "Select Machine", "PROMPT_SELECT_MACHINE")
        AppendLabel(oModule, "Select Database Name", "SELECT_OLAPDB_NAME")

        'Dashboard - Select, Explode, Zone in
        AppendLabel(oModule, "Select Report", "SELECT_REPORT")
        AppendLabel(oModule, "Select Report as Sub-Query", "SELECT_REPORT_SUB")
        AppendLabel(oModule, "Select Views to Delete", "SELECT_VIEWS_DELETE")
        AppendLabel(oModule, "Enter a name for the %1", "PROMPT_NAME_FOR_OBJECT")
        AppendLabel(oModule, "Select Local Cube File Repository Folder", "SELECT_CUBE_REPOS_DIR")
        ' Same text as REPOS_FOLDER_BROWSE further down. The two keys carry separate copies.
        AppendLabel(oModule, "Click OK to create this folder, or browse to select a different folder.", "SELECT_CONFIRM_FOLDER")
        'Dashboard Pervasive Db Details
        AppendLabel(oModule, "Generate New GUID", "GEN_NEW_GUID")
        AppendLabel(oModule, "Lookup Value", "SELECT_LOOKUP_VAL")
        AppendLabel(oModule, "Select Databases", "SELECT_DATABASES")
        AppendLabel(oModule, "Edit in SQL Editor", "EDIT_SQL")
        ' Same text as PROMPT_SELECT_FUNC_FOR_MEASURE above, held again under this key.
        AppendLabel(oModule, "Select function to perform on the Measure", "SELECT_MEASURE_FUNC")
        'Dashboard others
        AppendLabel(oModule, "Save As", "PROMPT_SAVE_AS")
        AppendLabel(oModule, "Specify Function Parameters", "PROMPT_SPECIFY_ADDIN_PARAMS")
        ' %1 is the current name in brackets, so "Sales" gives "Rename [Sales]".
        AppendLabel(oModule, "Rename [%1]", "USER_RENAME_OBJ")


        'Cube Control
        AppendLabel(oModule, "Runtime Viewer File (*.pr%1)|*.pr%1", "SAVE_PR_FILE")


        'Process Monitor Defaults Form
        AppendLabel(oModule, "Always Save Report Output To", "PROMPT_ALWAYS_SAVE_TO")
        AppendLabel(oModule, "Launch in Browser", "PROMPT_LAUNCH_BROWSER")
        AppendLabel(oModule, "Press Enter to Continue", "PROMPT_ENTER_TO_CONTINUE")

        'Add-In collections
        AppendLabel(oModule, "Add-In Function Builder", "ADDIN_FUNC_BUILDER")
        'Report Shortcuts
        AppendLabel(oModule, "Load Distinct Rows Only", "PROP_LOAD_DISTINCT_ONLY")
        ' Both row-limit captions tell the user in the text itself that a blank entry means all
        ' rows.
        AppendLabel(oModule, "Limit Rows (Leave Blank for All Rows)", "PROP_LOAD_LIMIT_ROWS")
        AppendLabel(oModule, "Show Distinct Rows", "PROP_SHOW_DISTINCT_ONLY")
        AppendLabel(oModule, "Top Rows (Leave Blank for All Rows)", "PROP_SHOW_TOP_ROWS")

        'User Status Strings
        AppendLabel(oModule, "Caching Changes", "STAT_CACHING_CHANGES")
        ' Status strings from here on are short verb phrases. Many start with "User" for steps
        ' that wait on the user.
        AppendLabel(oModule, "User Add", "STAT_USER_ADD")
        AppendLabel(oModule, "Reordering", "STAT_REORDER")
        AppendLabel(oModule, "Running Function", "STAT_RUN_FUNC")
        AppendLabel(oModule, "User Assigning Binary File", "STAT_ASSIGN_BIN_FILE")
        AppendLabel(oModule, "User Select Picture File", "STAT_SELECT_PIC")
        AppendLabel(oModule, "User Selecting Folder", "STAT_SELECT_DIR")
        AppendLabel(oModule, "User Selecting Template", "STAT_SELECT_TEMPLATE")
        AppendLabel(oModule, "User Selecting Cube File Path", "STAT_SELECT_CUB_PATH")
        AppendLabel(oModule, "User Specifying Output File", "STAT_SELECT_OUT_FILE")
        AppendLabel(oModule, "User Specifying Server", "STAT_SELECT_SERVER")
        AppendLabel(oModule, "User Selecting File", "STAT_SELECT_FILE")
        AppendLabel(oModule, "User Specifying DSN", "STAT_SELECT_DSN")
        AppendLabel(oModule, "User Specifying Driver", "STAT_SELECT_DRIVER")
        AppendLabel(oModule, "User Specifying File Value", "STAT_SELECT_TEXT_FILE")
        AppendLabel(oModule, "User Editing SQL", "STAT_EDIT_SQL")
        AppendLabel(oModule, "User Specifying PVS Database Name", "STAT_SELECT_PVSDB")
        AppendLabel(oModule, "User specifying OLAP database", "STAT_SELECT_OLAPDB")
        AppendLabel(oModule, "User generating GUID", "STAT_GEN_GUID")
        AppendLabel(oModule, "User selecting lookup value", "STAT_SELECT_LOOKUP")
        AppendLabel(oModule, "User Delete", "STAT_USER_DEL")
        AppendLabel(oModule, "Toggling Sort Order", "STAT_TOGGLE_SORT")
        AppendLabel(oModule, "Updating", "STAT_UPDATING")
        AppendLabel(oModule, "Seeking Object", "STAT_SEEK_OBJ")
        AppendLabel(oModule, "Building Menu", "STAT_BUILD_MENU")
        AppendLabel(oModule, "Building Menus", "STAT_BUILD_MENUS")
        AppendLabel(oModule, "Drilling Up", "STAT_DRILL_UP")
        AppendLabel(oModule, "Exploding Object", "STAT_EXPLODING")
        AppendLabel(oModule, "Zoning In on Object", "STAT_ZONE_IN")
        AppendLabel(oModule, "Building Menu & Properties", "STAT_BUILD_MENU_PROP")
        ' The five trailing dots are part of the text, as in BUSY_STATUS.
        AppendLabel(oModule, "Adding.....", "STAT_ADDING")
        AppendLabel(oModule, "Centralising Software Updates", "STAT_CENTRALISE_UPD")
        ' %1 is joined to "PR" with no space, matching OBJ_PR_FILE, so "X" gives "Making PRX
        ' File".
        AppendLabel(oModule, "Making PR%1 File", "STAT_CREATE_PR_FILE")
        ' %1 sits in brackets directly after "Function" with no space, so "Totals" gives
        ' "Executing Custom Function[Totals]".
        AppendLabel(oModule, "Executing Custom Function[%1]", "STAT_EXEC_CUST_FUNC")
        AppendLabel(oModule, "Removing Children", "STAT_REMOVING_CHILDREN")
        AppendLabel(oModule, "Deleting", "STAT_DELETING")
        ' "Deleted" is also held under DELETED_TEXT near the end of the method, and "Retrieving"
        ' below also appears under RETRIEVING. Each key has its own copy.
        AppendLabel(oModule, "Deleted", "STAT_DELETED")
        AppendLabel(oModule, "Shelling Out Design", "STAT_DESIGN")
        AppendLabel(oModule, "Locking Report", "STAT_LOCKING")
        AppendLabel(oModule, "Moving", "STAT_MOVING")
        AppendLabel(oModule, "Opening", "STAT_OPENING")
        AppendLabel(oModule, "Parsing", "STAT_PARSING")
        AppendLabel(oModule, "Pasting Objects", "STAT_PASTING")
        AppendLabel(oModule, "Renaming Object...", "STAT_RENAMING")
        AppendLabel(oModule, "Shelling Report", "STAT_SHELL_REP")
        AppendLabel(oModule, "Yielding to OS", "STAT_YIELD_OS")
        AppendLabel(oModule, "Notifying Process Monitor", "STAT_NOTIFY_PM")
        AppendLabel(oModule, "Building SQL", "STAT_BUILD_SQL")
        AppendLabel(oModule, "Builing Information Window", "STAT_BUILD_INF_WIN")
        AppendLabel(oModule, "Preview SQL", "STAT_PREV_SQL")
        AppendLabel(oModule, "Updating Report", "STAT_UPDATE_REP")
        AppendLabel(oModule, "UnLocking Report", "STAT_UNLOCK_REP")
        AppendLabel(oModule, "Showing Frames", "STAT_SHOW_FRAMES")
        AppendLabel(oModule, "Retrieving", "STAT_RETRIEVING")
        AppendLabel(oModule, "Refreshing Children", "STAT_REFRESH_CHILDREN")
        ' The text ends with a space after "Child", and that space is part of what is stored.
        AppendLabel(oModule, "Seeking Child ", "STAT_SEEK_CHILD")
        AppendLabel(oModule, "Activated Book", "STAT_ACTIVATED_BOOK")
        AppendLabel(oModule, "Clearing Data", "STAT_CLEARING_DATA")
        AppendLabel(oModule, "Cleared Data", "STAT_DATA_CLEARED")
        ' The clearing and cleared range texts both take the range as %1 with no brackets, so
        ' "A1:D9" gives "Clearing Range A1:D9" and "Cleared Range A1:D9".
        AppendLabel(oModule, "Clearing Range %1", "STAT_CREARING_RANGE")
        AppendLabel(oModule, "Cleared Range %1", "STAT_CLEARED_RANGE")
        AppendLabel(oModule, "Clearing Paramters", "STAT_CLEARING_PARAMS")
        AppendLabel(oModule, "Cleared Paramters", "STAT_CLEARED_PARAMS")
        AppendLabel(oModule, "Refreshing Pivots", "STAT_REFRESHING_PIVOTS")
        AppendLabel(oModule, "Refreshed Pivots", "STAT_REFRESHED_PIVOTS")
        AppendLabel(oModule, "Clearing PT Save Data Option", "STAT_CLEARING_PT_SAVE")
        AppendLabel(oModule, "Cleared PT Save Data Option", "STAT_CLEARED_PT_SAVE")
        AppendLabel(oModule, "Refreshing Book", "STAT_REFRESHING_BOOK")
        AppendLabel(oModule, "Refreshed Book", "STAT_REFRESHED_BOOK")
        AppendLabel(oModule, "Saving", "STAT_SAVING")
        AppendLabel(oModule, "Saved", "STAT_SAVED")
        AppendLabel(oModule, "Releasing", "STAT_RELEASING")
        AppendLabel(oModule, "Released", "STAT_RELEASED")
        AppendLabel(oModule, "Running ETL Pre Checks", "STAT_RUNNING_ETL_PRE_CHECKS")
        ' %1 is a count placed first, so 12 gives "12 rows affected". The ETL inserted and updated
        ' texts further down use the same count-first form.
        AppendLabel(oModule, "%1 rows affected", "STAT_ROWS_AFFECTED")
        AppendLabel(oModule, "Setting Locale", "STAT_SET_LOCALE")

        ' Startup stages, one short phrase each. STAT_LOADING_OBJ takes the item being loaded as
        ' %1 after "Loading".
        AppendLabel(oModule, "Loading Images", "STAT_LOADING_IMAGES")
        AppendLabel(oModule, "Loading GUI", "STAT_LOADING_GUI")
        AppendLabel(oModule, "Loading Menus", "STAT_LOADING_MENUS")
        AppendLabel(oModule, "Loading Labels", "STAT_LOADING_LABELS")
        AppendLabel(oModule, "Loading Objects", "STAT_LOADING_OBJECTS")
        AppendLabel(oModule, "Loading %1", "STAT_LOADING_OBJ")
        AppendLabel(oModule, "Initialising", "STAT_INITIALISING")
        AppendLabel(oModule, "Starting", "STAT_STARTING")
        AppendLabel(oModule, "System Checks", "STAT_RUN_SYS_CHECKS")
        AppendLabel(oModule, "Connecting to Repository", "STAT_CONNECT_REPOS")
        AppendLabel(oModule, "Connecting to Database", "STAT_CONNECT_DB")
        AppendLabel(oModule, "Launching GUI", "STAT_LAUNCHING_GUI")
        AppendLabel(oModule, "Running License Checks", "STAT_LIC_CHECK")
        ' STAT_DATA_OUT and STAT_DATA_IN put the report name in brackets. STAT_DATA_OUT_DETAIL
        ' puts %1 first and then "[Report ID %2]", so "Sheet" and 42 give "Data Output: Sheet :
        ' [Report ID 42]".
        AppendLabel(oModule, "Data Out : Report [%1]", "STAT_DATA_OUT")
        AppendLabel(oModule, "Data In : Report [%1]", "STAT_DATA_IN")
        AppendLabel(oModule, "Data Output: %1 : [Report ID %2]", "STAT_DATA_OUT_DETAIL")
        AppendLabel(oModule, "[NO DATA]", "STAT_NO_DATA")
        ' ETL stages, again in pairs of an in-progress form and a finished form, such as opening
        ' and opened, emptying and emptied, applying and applied.
        AppendLabel(oModule, "Applying Pre Data Transformations", "STAT_ETL_APPLY_PRE_DATA_TRANSFORM")
        AppendLabel(oModule, "Opening Data Target", "STAT_ETL_OPEN_TARGET")
        AppendLabel(oModule, "Data Target Opened", "STAT_ETL_TARGET_OPENED")
        AppendLabel(oModule, "Emptying Data Target", "STAT_ETL_EMPTYING_TARGET")
        AppendLabel(oModule, "Target Emptied", "STAT_ETL_TARGET_EMPTIED")
        AppendLabel(oModule, "Extracting and Loading Data", "STAT_ETL_EXTRACT_AND_LOAD")
        AppendLabel(oModule, "%1 Records Inserted", "STAT_ETL_RECORDS_INSERTED")
        AppendLabel(oModule, "%1 Records Updated", "STAT_ETL_RECORDS_UPDATED")
        AppendLabel(oModule, "Closing Target", "STAT_ETL_CLOSING_TARGET")
        AppendLabel(oModule, "Applying Data Transformations", "STAT_ETL_APPLYING_DATA_TRANSFORMS")
        AppendLabel(oModule, "Data Transformations Applied", "STAT_ETL_DATA_TRANSFORMS_APPLIED")
        ' Both texts put their value after " : " with no brackets, one for the source that was
        ' opened and one for the target table that was dropped.
        AppendLabel(oModule, "Opened Source : %1", "STAT_ETL_OPENED_SOURCE")
        AppendLabel(oModule, "Dropped Targ Table : %1", "STAT_ETL_DROPPED_TARG")
        AppendLabel(oModule, "Activating Workbook", "STAT_ACTIVATING_WOOK")
        AppendLabel(oModule, "Creating Template %1", "STAT_CREATING_TEMPLATE")
        AppendLabel(oModule, "Closing Workbook", "STAT_CLOSING_BOOK")
        AppendLabel(oModule, "Updating Report Output Context", "STAT_UPDATING_REP_OUT_CONTEXT")
        AppendLabel(oModule, "Waiting for user selection", "STAT_WAIT_USER_SELECTION")
        AppendLabel(oModule, "Getting Handle to Workbook %1", "STAT_GET_BOOK_HANDLE")
        ' MSG_ keys hold message bodies, and the matching titles sit nearby under HEAD_ or _HEAD
        ' keys, such as HEAD_NO_VIEWS for MSG_NO_VIEWS_TO_DROP.
        AppendLabel(oModule, "No views to drop.", "MSG_NO_VIEWS_TO_DROP")
        AppendLabel(oModule, "No Views", "HEAD_NO_VIEWS")
        AppendLabel(oModule, "No indexes found on this table", "MSG_NO_INDEXES")
        AppendLabel(oModule, "There are no expressions defined for this container", "MSG_NO_EXPRESSIONS")
        AppendLabel(oModule, "No Expressions", "MSG_NO_EXPRESSIONS_HEAD")
        AppendLabel(oModule, "Not Found", "MSG_NOT_FOUND_HEAD")
        AppendLabel(oModule, "Warning", "HEAD_WARNING")
        AppendLabel(oModule, "Invalid Type", "HEAD_INVALID_TYPE")
        AppendLabel(oModule, "Current Login Credentials", "HEAD_LOGON_CREDENTIALS")
        AppendLabel(oModule, "Cube generated successfully.", "MSG_CUBE_GENERATED")
        ' %1 is the container name in brackets inside the success sentence.
        AppendLabel(oModule, "All checks on Expressions in container [%1] Succeeded.", "MSG_ALL_EXPR_CHECKS_SUCCESS")
        AppendLabel(oModule, "Invalid template file %1 specified for OpenXML render", "INVALID_FILE_FOR_RENDER")
        AppendLabel(oModule, "You must serialize %1 before performing this function.", "MSG_SERIALISE_BEFORE_FUNCTION")
        ' %1 is a row count inside the sentence, so 250 gives "The table has 250 rows."
        AppendLabel(oModule, "The table has %1 rows.", "MSG_TABLE_ROW_COUNT")
        ' %1 in brackets is the text that was searched for and %2 a count, so "Cust" and 3 give
        ' "[Cust] was replaced 3 times in the container."
        AppendLabel(oModule, "[%1] was replaced %2 times in the container.", "MSG_REPLACE_COUNT")
        AppendLabel(oModule, "The Container has no Depandants.", "MSG_CONTAINER_NO_DEPENDS")
        AppendLabel(oModule, "Row Count", "HEAD_ROW_COUNT")
        AppendLabel(oModule, "Dependency List", "HEAD_DEPENDS_LIST")
        AppendLabel(oModule, "No Dependencies", "HEAD_NO_DEPENDS")


        ' File and Window menu captions. The ampersand in captions such as "E&xit" and "&Cascade"
        ' marks the following letter as the Windows menu access key, shown underlined and reached
        ' with Alt plus that letter, and the ampersand itself is not displayed.
        AppendLabel(oModule, "Backup Metadata and Templates", "FILE_MENU_DEF_CAPTION_BACKUP")
        AppendLabel(oModule, "Change MetaData Repository", "FILE_MENU_DEF_CATION_CHANGE_METADATA")
        AppendLabel(oModule, "Compact MetaData", "FILE_MENU_DEF_CATION_COMPACT_METADATA")
        AppendLabel(oModule, "Change Software Update Folder", "FILE_MENU_DEF_CATION_CHANGE_SOFT_UPDATE")
        AppendLabel(oModule, "Configure Internet Connection", "FILE_MENU_DEF_CATION_CHANGE_CONFIG_INTERNET")
        AppendLabel(oModule, "E&xit", "FILE_MENU_DEF_CATION_CHANGE_EXIT")
        AppendLabel(oModule, "Tile &Horizontally", "WIN_MENU_DEF_CAPTION_TILE_HOR")
        AppendLabel(oModule, "Tile &Vertically", "WIN_MENU_DEF_CATION_TILE_VERT")
        AppendLabel(oModule, "&Cascade", "WIN_MENU_DEF_CATION_CASCADE")
        ' Captions for links and help entries. The key names end in _ALIAS, and the texts are
        ' short words with no markers.
        AppendLabel(oModule, "Powered by Sage Evdavia", "POWERE_BY_ALC")
        AppendLabel(oModule, "Website", "EVDAVIA_WEB_SITE_ALIAS")
        AppendLabel(oModule, "Knowledgebase", "EVDAVIA_WEB_INFO_BASE_ALIAS")
        AppendLabel(oModule, "Contact Us", "EVDAVIA_WEB_CONTACT_US_ALIAS")
        AppendLabel(oModule, "Training", "EVDAVIA_ACADEMY_WEB_SITE_ALIAS")
        AppendLabel(oModule, "User Forum", "EVDAVIA_FORUM_WEB_SITE_ALIAS")
        AppendLabel(oModule, "Give Us feedback", "EVDAVIA_FEEDBACK_WEB_SITE_ALIAS")
        AppendLabel(oModule, "Help", "EVDAVIA_HELP_WEB_SITE_ALIAS")
        ' Top-level menu captions, each with one access-key letter after an ampersand.
        ' BASE_MENU_DEF_CAPTION_HELP_ROOT holds "Help" with no ampersand, while
        ' BASE_MENU_DEF_CAPTION_MAIN_HELP holds "&Help" with one.
        AppendLabel(oModule, "&File", "BASE_MENU_DEF_CAPTION_FILE")
        AppendLabel(oModule, "&Edit", "BASE_MENU_DEF_CAPTION_EDIT")
        AppendLabel(oModule, "Help", "BASE_MENU_DEF_CAPTION_HELP_ROOT")
        AppendLabel(oModule, "&Action", "BASE_MENU_DEF_CAPTION_MAIN_EDIT")
        AppendLabel(oModule, "&Report", "BASE_MENU_DEF_CAPTION_MAIN_REPORT")
        AppendLabel(oModule, "&Instance", "BASE_MENU_DEF_CAPTION_MAIN_INSTANCE")
        AppendLabel(oModule, "&Tools", "BASE_MENU_DEF_CAPTION_CUSTOM")
        AppendLabel(oModule, "&Window", "BASE_MENU_DEF_CAPTION_WINDOW")
        AppendLabel(oModule, "&Help", "BASE_MENU_DEF_CAPTION_MAIN_HELP")
        AppendLabel(oModule, "Open", "BASE_MENU_DEF_CAPTION_OPEN")
        ' Both this question and the next end with two vbCrLf, so each text closes with a line
        ' break and an empty line.
        AppendLabel(oModule, "Would you like to allow the %1 AutoConnection wizard to create it now (Recommended)?" & vbCrLf & vbCrLf, "PROMPT_AUTO_CONN_WIZ_CREATE")
        AppendLabel(oModule, "Would you like to launch the Date Dimension Generator to create the table in the database?" & vbCrLf & vbCrLf, "PROMPT_LAUNCH_DATEDIM")
        AppendLabel(oModule, "Missing Date Dimension Table", "MISSING_DATE_DIM")
        ' %1 follows "launch", so a module name such as "Designer" gives "Would you like to launch
        ' Designer now?".
        AppendLabel(oModule, "Would you like to launch %1 now?", "PROMPT_LAUNCH_MODULE")
        AppendLabel(oModule, "Missing Cube File", "MISSING_CUBE_FILE")

        AppendLabel(oModule, "Script Execution Error", "SCRIPT_EXEC_ERR")
        AppendLabel(oModule, "SQL Execution Error", "SQL_EXEC_ERR")
        ' %1 is joined straight onto "OBVOLOR.DLL" with no separator, so the value placed there
        ' has to be a folder path that already ends with a backslash. With "C:\Tools\" the
        ' question names C:\Tools\OBVOLOR.DLL. With "C:\Tools" it would name C:\ToolsOBVOLOR.DLL.
        AppendLabel(oModule, "Would you like to attempt to re-register the DLL file %1OBVOLOR.DLL now?", "PROMPT_REG_OBVOLOR")
        ' %1 is a folder in brackets. Unlike the re-register question just above, the value here
        ' stands alone, so the closing bracket follows it directly.
        AppendLabel(oModule, "Would you like to attempt to re-register all the DLL files in [%1] now?", "PROMPT_REG_DLLS")
        AppendLabel(oModule, "Free License Requires Update", "FREE_LIC_REQUIRES_UPDATE")
        'Excel render labels
        AppendLabel(oModule, "Template", "XL_TEMPLATE_NAME")
        ' Render format names. XL_2007 holds only the plain product word, while XL_97_TO_2003
        ' carries a range of years in its text.
        AppendLabel(oModule, "Workbook", "XL_WORKBOOK_NAME")
        AppendLabel(oModule, "Excel 97-2003", "XL_97_TO_2003")
        AppendLabel(oModule, "Excel", "XL_2007")
        'Report type object labels
        AppendLabel(oModule, "Binary", "OBJ_BINARY")
        AppendLabel(oModule, "Macro Enabled", "OBJ_MACRO_ENABLED")


        ' The AUTH_ phrases are lower case with no end mark, so they read as the end of a sentence
        ' about what a user may do. AUTH_ACCESS_ADMIN_TOOL takes %1 after "access the".
        AppendLabel(oModule, "access the %1", "AUTH_ACCESS_ADMIN_TOOL")
        AppendLabel(oModule, "create new reports", "AUTH_CREATE_REPORTS")
        AppendLabel(oModule, "schedule reports", "AUTH_SCHEDULE_REPORTS")
        AppendLabel(oModule, "use advanced options", "AUTH_ADVANCED_OPTS")
        AppendLabel(oModule, "run report requests", "AUTH_REN_REP_RQS")
        ' "Sales" and "Archive" give "Move Sales To Archive".
        AppendLabel(oModule, "Move %1 To %2", "MOVE_FROM_TO")
        'Licensing changes
        AppendLabel(oModule, "Export Module (OBVOLOR.DLL) is missing or not registered.", "OBVOLOR_MISSING")
        ' The four login modes, one caption each, under LOGIN_ keys.
        AppendLabel(oModule, "Standard Login", "LOGIN_STANDARD")
        AppendLabel(oModule, "Integrated OS Login", "LOGIN_INTEGRATED")
        AppendLabel(oModule, "Workstation Login", "LOGIN_WORKSTATION")
        AppendLabel(oModule, "Prompt User for Selection", "LOGIN_PROMPT_SELECT")
        AppendLabel(oModule, "Enterprise", "OBJ_ENTERPRISE")
        AppendLabel(oModule, "Home", "OBJ_HOME")
        ' WARN_EXPIRY takes a name as %1 and a day count as %2, while the next three warnings take
        ' only the day count as %1. "Client" and 5 give "Warning: unregistered Client license
        ' expires in 5 days."
        AppendLabel(oModule, "Warning: unregistered %1 license expires in %2 days.", "WARN_EXPIRY")
        AppendLabel(oModule, "Warning: Evaluation license expires in %1 days.", "WARN_EVAL_EXPIRY")
        AppendLabel(oModule, "Warning: Trial license expires in %1 days.", "WARN_TRIAL_EXPIRY")
        AppendLabel(oModule, "Warning: Client License Expires in %1 days.", "WARN_CLIENT_EXPIRY")
        'end change
        AppendLabel(oModule, "Warning : the other reports that use this template will have their template replaced with this one.", "WARN_SHARED_TEMPLATE_REPLACE")
        ' Title for the shared-template warning on the line above.
        AppendLabel(oModule, "Template in Use", "WARN_SHARED_TEMPLATE_REPLACE_HEAD")
        'Template extension change warning message
        AppendLabel(oModule, "Warning : Changing the file extension will alter the file format." & vbCrLf & vbCrLf & _
                                    "Are you sure you wish to alter the extension to [%1] and change the file to type [%2]?", "WARN_TEMPLATE_FORMAT_CHANGE")
        ' The trailing " _" continues one statement onto the next source line, and & joins the
        ' pieces into one text, so this is still a single AppendLabel call. Doubled quotes give
        ' one quote each, so the option name shows as "Save Data with Table Layout". A blank line
        ' separates the warning from the question.
        AppendLabel(oModule, "There are Pivot Tables in this workbook that use the ""Save Data with Table Layout"" option. This can make your reports very large and is not recommended." & vbCrLf & vbCrLf & _
                        "Do you want the option switched off for these Pivot Tables (Recommended)?", "WARN_SWITCH_OFF_SAVE_DATA_WITH_TABLE")
        ' The limit of 30 is written into the text, not a marker, so this text shows 30 whatever
        ' limit is applied. Changing the limit does not change the wording.
        AppendLabel(oModule, "This OEM version of Evdavia requires a valid OEM Key to be supplied via the integration SDK to function in full functionality mode.  Until this is done it licensed for evaluation purposes only and will provide limited functionality including the following:-" & vbCrLf & vbCrLf & _
                                            "Maximum of 30 rows per report", "OEM_VER_NO_KEY")
        AppendLabel(oModule, "This installation of Evdavia has been licensed for evaluation purposes only and will provide limited functionality.", "EVAL_LIC_ONLY")
        AppendLabel(oModule, "OEM Demo Mode", "OEM_DEMO_MODE")
        AppendLabel(oModule, "Demo Mode", "DEMO_MODE")
        AppendLabel(oModule, "License Expiry", "HEAD_LIC_EXPIRE")
        ' Both parts of the heading are markers, %1 before "has not been" and %2 after it.
        ' "Product" and "registered" give "Product has not been registered".
        AppendLabel(oModule, "%1 has not been %2", "HEAD_NOT_SERIALISED")
        AppendLabel(oModule, "It is possible that the problem is being caused by outdated or missing libraries on this workstation. Would you like to view the Client Library information for this installation to try and help rectify the problem?", "MISSING_OR_OUTDATE_LIBS")
        AppendLabel(oModule, "Application aborting.", "APP_ABORTING")
        AppendLabel(oModule, "Unexpected error.", "UNEXPECTED_ERROR")


        'Report Repository Dialog Labels
        AppendLabel(oModule, "Report Repository Problem", "REPOSITORY_ERROR")
        ' Titles for setup problems and the repository dialog. REPOS_SEL_PATH repeats the text of
        ' SELECT_REPOS_FOLDER, and REPOS_FOLDER_BROWSE repeats SELECT_CONFIRM_FOLDER.
        AppendLabel(oModule, "Component Registration Problem", "COMPONENT_REG_PROBLEM")
        AppendLabel(oModule, "Configuration Error", "CONFIGURATION_PROBLEM")
        AppendLabel(oModule, "Create New Report Repository", "REPOS_CREATE_NEW")
        AppendLabel(oModule, "Select Existing Report Repository", "REPOS_SEL_EXIST")
        ' The text ends with a space after the closing parenthesis, and that space is part of what
        ' is stored.
        AppendLabel(oModule, "Create/Select Report (MetaData) Repository ", "REPOS_CREATE_OR_SEL")
        AppendLabel(oModule, "A Report (MetaData) Repository is required for the application to function. Please select one of the options below.", "REPOS_PROMPT")
        AppendLabel(oModule, "Select MetaData for your System Type", "REPOS_SEL_TYPE")
        AppendLabel(oModule, "Select Report Repository (MetaData) Folder", "REPOS_SEL_PATH")
        AppendLabel(oModule, "Click OK to create this folder, or browse to select a different folder.", "REPOS_FOLDER_BROWSE")
        AppendLabel(oModule, "Select MetaData Folder", "REPOS_SEL_FOLDER")
        'Software update and template selection prompts
        AppendLabel(oModule, "Select Software Updates Folder", "SEL_SOFT_UPDATE_PATH")
        ' Detail text for the software update folder picker, titled by SEL_SOFT_UPDATE_PATH on the
        ' line above.
        AppendLabel(oModule, "Choose the folder that will house the centralised software update files for networked workstations to share from.", "PROMPT_SEL_SOFT_UPDATE_PATH")
        AppendLabel(oModule, "Select Workbook to Convert to Template", "PROMPT_SEL_BOOK_TO_TEMPLATE")
        AppendLabel(oModule, "Select an Excel Workbook from the list below. The format of this workbook will be stored as a template for this report.", "PROMPT_SEL_BOOK_TO_TEMPLATE_DETAIL")

        ' Four load choices. The wording tells them apart by whether new rows are inserted,
        ' existing rows updated, or both.
        AppendLabel(oModule, "Insert New", "INSERT_NEW")
        AppendLabel(oModule, "Insert All", "INSERT_ALL")
        AppendLabel(oModule, "Insert New and Update Existing", "INSERT_AND_UPDATE")
        AppendLabel(oModule, "Update Existing Only", "UPDATE_EXIST_ONLY")

        ' Ends with a space after "Variable", and that trailing space is part of the stored text.
        AppendLabel(oModule, "Enter a value for Variable ", "PROMPT_FOR_VARIABLE")
        AppendLabel(oModule, "Select System Variable", "PROMPT_FOR_SYSVAR")
        AppendLabel(oModule, "Set Config Options for Excel Output Engine", "PROMPT_SET_RENDER_CONFIG")
        ' The detail text itself warns that the setting affects every report on every workstation,
        ' so it pairs with the title on the line above.
        AppendLabel(oModule, "Configure your Excel Output Engine here. Warning: This will affect how all Reports Run on all Workstations.", "PROMPT_SET_RENDER_CONFIG_DETAIL")
        AppendLabel(oModule, "Enter %1 Website Address", "PROMPT_WEBSITE_ADDRESS")
        AppendLabel(oModule, "Enter New Password", "PROMPT_NEW_PASSWORD")

        ' %1 is the command line, placed after a blank line so it stands apart from the
        ' explanation. SCHEDULING_COMMAND on the next line is its title.
        AppendLabel(oModule, "The scheduling command line for the report has been copied to the clipboard. Paste this command into your scheduler to schedule the report. The command is: " & vbCrLf & vbCrLf & "%1", "SCHEDULING_COMMAND_PROMPT")
        AppendLabel(oModule, "Scheduling Command", "SCHEDULING_COMMAND")
        AppendLabel(oModule, "Please note that the Report has no Output File specified. Reports that are scheduled usually require an Output File to be specified to be useful.", "SCHEDULE_REPORT_WITH_NO_OUTPUT")
        ' %1 is the temp file path in brackets, and the text calls the error non-critical.
        AppendLabel(oModule, "Non Critical Error occurred attempting to clean up temp file: [%1]. Please delete it manually.", "ERR_CLEAN_UP_TEMP_FILE")
        ' %1 is the lookup error, placed after a blank line below the explanation.
        AppendLabel(oModule, "An error occurred attempting to retrieve lookup data. This error does not prevent you from running the report but may cause the lookup feature to be unavailable. The error was: - " & vbCrLf & vbCrLf & "%1", "ERR_RETRIEVE_LOOKUP")
        AppendLabel(oModule, "Cannot save report rendered via OpenXML to specified output format %1", "ERR_CANNOT_SAVE_TO_FORMAT")
        AppendLabel(oModule, "Unsupported Output format id [%1] requested for file output.", "ERR_UNSUPPORTED_OUTPUT_FORMAT")
        AppendLabel(oModule, "Error applying Field Aliases %1", "ERR_APPLYING_FIELD_ALIASING")
        AppendLabel(oModule, "Bulk Import/Update Reports not supported", "ERR_BULK_IMP_NOT_SUPPORTED")

        ' Doubled quotes put a quote on each side of %1, with no space before the first one, so
        ' "run.log" gives: The log file"run.log" does not exist.
        AppendLabel(oModule, "The log file""%1"" does not exist.", "ERR_LOG_FILE_NOT_EXIST")
        ' %1 sits inside single quotes rather than brackets, so "Sales" gives "The cube 'Sales'
        ' does not exist in this Data Source."
        AppendLabel(oModule, "The cube '%1' does not exist in this Data Source.", "ERR_CUBE_NOT_IN_DATA_SOURCE")

        AppendLabel(oModule, "The code must begin and end with a @ symbol", "ERR_PASS_TH_CODE_FORMAT")
        ' %1 is the maximum path length, so 260 gives "The File Path Cannot Exceed 260
        ' Characters."
        AppendLabel(oModule, "The File Path Cannot Exceed %1 Characters.", "ERR_PATH_CANNOT_EXCEED_CHARS")
        ' The second paragraph starts with a space after the blank line. HEAD text for this
        ' message is ERR_NO_OPEN_BOOKS_TO_LINK_HEAD on the next line.
        AppendLabel(oModule, "This function lets you create a template from an open workbook that will be used in future for this report. " & vbCrLf & vbCrLf & " There must be a WorkBook open in Excel to perform this function.", "ERR_NO_OPEN_BOOKS_TO_LINK")
        AppendLabel(oModule, "No Workbooks Open to Link", "ERR_NO_OPEN_BOOKS_TO_LINK_HEAD")
        AppendLabel(oModule, "%1 File Creation", "ACT_FILE_CREATION")
        ' %1 comes first and is followed by a space and the question, so it takes a whole sentence
        ' with its own end mark. "Disk full." gives "Disk full. Would you like to abort the
        ' report?"
        AppendLabel(oModule, "%1 Would you like to abort the report?", "PROMPT_ABORT_REPORT")

        AppendLabel(oModule, "DDF File Conflict", "DDF_CONFLICT")
        ' %1 is the name of what has not been registered, followed by a blank line and the
        ' purchase note.
        AppendLabel(oModule, "Please note that %1 has not been registered and will run for a trial period." & vbCrLf & vbCrLf & "To purchase it please contact your reseller.", "SYS_NOT_REGISTERED")

        AppendLabel(oModule, "Enter Company Connect Details", "PROMPT_CO_CONNECT")
        AppendLabel(oModule, "Company Folder", "OBJ_CO_FOLDER")
        AppendLabel(oModule, "User Name", "OBJ_USER_NAME")
        AppendLabel(oModule, "Master Login", "MASTER_LOGON")
        AppendLabel(oModule, "Choose Table(s) to add Expressions from", "CHOOSE_TABLES")
        AppendLabel(oModule, "Enter Data Connection Details for %1 %2", "ENTER_CONN_DETAILS")
        AppendLabel(oModule, "Login", "HEAD_LOGIN")
        AppendLabel(oModule, "No Login Credentials Available.", "HEAD_NO_LOGIN_CRED")
        AppendLabel(oModule, "Client Libraries Report", "HEAD_DLL_DETAILS")
        AppendLabel(oModule, "Invalid Code", "HEAD_INVALID_CODE")
        ' The caption tells the user that a blank server means the local engine.
        AppendLabel(oModule, "Server (leave blank for local engine)", "PVS_SERVER_LBL")
        ' Four markers in brackets: %1 the error, %2 the field, %3 the table and %4 the last item
        ' reached. The question offers Abort, Retry or Ignore, so the wording assumes a
        ' three-button dialog.
        AppendLabel(oModule, "The error [%1] occurred while attempting to clean the Pivot Field [%2] in the Pivot Table [%3]. The last accessed Pivot Item was [%4]. Would you like to Abort, Retry or Ignore?", "ERR_CLEAN_PV_TABLE")
        AppendLabel(oModule, "Error Occurred Cleaning Pivot Items", "HEAD_ERR_CLEAN_PV_TABLE")
        AppendLabel(oModule, "Would you like to ignore any further errors.?", "IGNORE_MORE_ERRORS")
        AppendLabel(oModule, "Pivot Item Clean Up", "HEAD_PIVOT_CLEAN")
        ' %1 names the missing file and %2 the folder in brackets. HEAD_HELP_FILE_MISSING on the
        ' next line is its title.
        AppendLabel(oModule, "The %1 is missing. It should be in the folder [%2]. To run this help you will have to obtain or download this file.", "HELP_FILE_MISSING")
        AppendLabel(oModule, "Help File Missing", "HEAD_HELP_FILE_MISSING")
        AppendLabel(oModule, "The Container you sampled contains no data.", "NO_DATA_CONTAINER")
        AppendLabel(oModule, "Internet Access Settings", "INTERNET_ACC_SETTINGS")

        ' %1 is the missing file in brackets, and the text asks for it to be placed in the
        ' directory before trying again.
        AppendLabel(oModule, "The File [%1] does not exist and is required by the update. Please place the file in the directory and then try again.", "ERR_MISSING_FILE")
        ' "Confirm Action:" is followed by a blank line and then %1, the action itself.
        ' HEAD_PROMPT_CONFIRM_ACTION on the next line is its title.
        AppendLabel(oModule, "Confirm Action:" & vbCrLf & vbCrLf & "%1", "PROMPT_CONFIRM_ACTION")
        AppendLabel(oModule, "Confirm Execute Command", "HEAD_PROMPT_CONFIRM_ACTION")

        ' ACT_ captions for actions offered on objects, each a short noun or verb phrase with no
        ' markers.
        AppendLabel(oModule, "Import Report", "ACT_IMPORT_REP")
        AppendLabel(oModule, "PVS.SQL DB Manager", "ACT_PVS_DB_MNGR")
        AppendLabel(oModule, "Connection Driver Properties", "ACT_CONN_DRV_PROP")
        AppendLabel(oModule, "Query Connection Directly", "ACT_QUERY_CON_DIRECT")
        AppendLabel(oModule, "Launch Date Dimension Tool", "ACT_DATE_DIM_TOOL")
        AppendLabel(oModule, "Warehouse Toolbox", "ACT_WAREHOUSE_TOOLBOX")
        AppendLabel(oModule, "Drop Created Views", "ACT_DROP_VIEWS")
        AppendLabel(oModule, "Publish Data", "ACT_PUBLISH_DATA")

        'New labels
        AppendLabel(oModule, "Edit %1", "ACT_EDIT_ITEM")
        ' Captions for run options of a report, each a short phrase. ACT_ALLOW_POST_HOOK further
        ' down is the only one with a marker.
        AppendLabel(oModule, "Refresh Add-In Links", "ACT_REFRESH_ADDINS")
        AppendLabel(oModule, "Write Book Summary Information", "ACT_WRITE_BOOK_SUMMARY")
        AppendLabel(oModule, "Refresh Pivot Table Data", "ACT_REFRESH_PIVOT_DATA")
        AppendLabel(oModule, "Name Ranges and Update Excel Formulae", "ACT_NAME_RANGES_AND_FORMULAE")
        AppendLabel(oModule, "Force Book Recalculation", "ACT_FORCE_BOOK_RECALC")
        AppendLabel(oModule, "Allow Running of Add-Ins", "ACT_ALLOW_RUN_ADDINS")
        AppendLabel(oModule, "Allow Running of Template Macros", "ACT_ALLOW_RUN_MACROS")
        AppendLabel(oModule, "Allow Autoformatting of Data Sheet", "ACT_ALLOW_AUTO_FORMAT")
        AppendLabel(oModule, "Allow Retaining of Run Instances", "ACT_ALLOW_RETAIN_INSTANCE")
        AppendLabel(oModule, "Allow Run Instance Auditing", "ACT_ALLOW_RETAIN_INSTANCE_AUDIT")
        AppendLabel(oModule, "Allow Output File Generation", "ACT_ALLOW_OUTPUT_FILE_GEN")
        AppendLabel(oModule, "Take Tight Control of Excel", "ACT_TAKE_TIGHT_CONTROL_XL")
        AppendLabel(oModule, "Take Tight Control of WorkBook", "ACT_TAKE_TIGHT_CONTROL_BOOK")
        AppendLabel(oModule, "Allow Book to Close on Completion", "ACT_ALLOW_BOOK_CLOSE_COMPLETE")
        AppendLabel(oModule, "Automatically Activate Reports", "ACT_AUTOMATIC_ACTIVATE_REPORTS")
        AppendLabel(oModule, "Lock Windows when Locking Workbooks", "ACT_LOCK_WINDOWS_ON_BOOK_LOCK")
        AppendLabel(oModule, "Forces Reports to Abort if no data returned", "ACT_FORCE_ABORT_ON_NO_DATA")
        AppendLabel(oModule, "Allow Render Delays for User Cancel", "ACT_ALLOW_RENDER_DELAYS_FOR_CANCEL")
        AppendLabel(oModule, "Refresh Excel Formulae in Raw Data", "ACT_REFRESH_XL_FORMULAE_IN_RAW_DATA")
        AppendLabel(oModule, "Maintain Pivot Cache Cube Connections", "ACT_MAINTAIN_PIVOT_CACHE_CONN")
        AppendLabel(oModule, "Attempt Repair Colorless Charts in Excel 12", "ACT_ATTEMPT_REPAIR_XL12_CHARTS")
        ' %1 follows "Render Hook" with a space and no brackets, so a hook number such as 2 gives
        ' "Allow Running of Render Hook 2".
        AppendLabel(oModule, "Allow Running of Render Hook %1", "ACT_ALLOW_POST_HOOK")
        AppendLabel(oModule, "Requires %1", "REQUIRES_OBJECT")
        AppendLabel(oModule, "Show Report In Consolidation Mode Only", "SHOW_REPORT_ONLY_IN_CONSOLIDATION_MODE")

        'ETL Stuff
        AppendLabel(oModule, "Standard Execution Mode - Use this mode when running production ETLs", "OUT_MODE_STD_ETL_EXEC")
        ' The output mode captions use the form "Name - explanation", with the name doubling as
        ' the mode's short title.
        AppendLabel(oModule, "Debug Execution Mode- Use while trying to locate problems in ETLs", "OUT_MODE_DEBUG_ETL_EXEC")
        AppendLabel(oModule, "Excel - Use this mode when running production reports", "OUT_MODE_EXCEL")
        AppendLabel(oModule, "Screen - Use this mode for debugging the data input stage of a report", "OUT_MODE_SCREEN")
        AppendLabel(oModule, "Screen (SQL Debug) - Use this mode for debugging SQL in the data input stage", "OUT_MODE_SCREEN_DEBUG")

        ' Band-aid Information for Excel Render (only useful if you know Excel)
        AppendLabel(oModule, "An error occurred attempting to render data to Excel. " & vbCrLf & _
         "This can be due to a number of reasons. Likely causes are: - " & vbCrLf & _
         "1. A Report Column is of a type not supported by Excel (e.g. binary or image data)" & vbCrLf & _
         "2. A template is being used and the template errors when the data is inserted (if so, check the template)" & vbCrLf & _
         "3. A Template is being used and the Sheet Order has been changed (the first sheet should always be for the raw data)." & vbCrLf & _
         "4. A Template is being used and a Parameter Sheet has been requested but the Second Sheet is not a Blank Parameter sheet." & vbCrLf, "ERROR_RENDERING_XL")


        'Importing reports labels
        AppendLabel(oModule, "Import Report", "IMPORT_REPORT_LABEL")
        ' Labels for the import report screen. IMPORT_REPORT_LABEL holds the same "Import Report"
        ' text as ACT_IMPORT_REP above, as a separate copy.
        AppendLabel(oModule, "Select Import File", "SELECT_IMPORT_FILE_LABEL")
        AppendLabel(oModule, "Report Name", "REPORT_NAME_LABEL")
        AppendLabel(oModule, "Created by Company", "COMPANY_NAME_LABEL")
        AppendLabel(oModule, "Report Container Source", "REPORT_CONTAINER_LABEL")
        AppendLabel(oModule, "Creation Time", "CREATION_TIME_LABEL")
        AppendLabel(oModule, "Original Template Name", "TEMPLATE_NAME_LABEL")
        AppendLabel(oModule, "Template File Size (bytes)", "TEMPLATE_FILE_SIZE_LABEL")
        AppendLabel(oModule, "Original Connection Name", "CONNECTION_NAME_LABEL")
        AppendLabel(oModule, "Original Connection Type", "CONNECTION_TYPE_LABEL")
        AppendLabel(oModule, "Target Connection", "TARGET_CONNECTION_LABEL")
        AppendLabel(oModule, "Target Connection Type", "TARGET_CONNECTION_TYPE_LABEL")
        AppendLabel(oModule, "Report Destination", "REPORT_DESTINATION_LABEL")
        AppendLabel(oModule, "Import", "IMPORT_LABEL")
        AppendLabel(oModule, "Reading Import File", "READ_IMPORT_FILE_LABEL")
        AppendLabel(oModule, "Import Succeeded", "IMPORT_SUCCEEDED_LABEL")


        ' Band-aid Information for DB Errors (only useful if you know a bit about Databases)
        AppendLabel(oModule, "The error could be caused by a known Database Access Driver problem or could be caused by a problem with your data. To check the known issues in the help file press Help below.", "REPORT_EXEC_ASSIST_MSG")

        'Prompt the user with extra info about the DDF file before replacing/using the current version
        AppendLabel(oModule, "A file [%1] already exists in the Data folder but different version of the DDF file is available in the Program Folder. The file details are shown below: " & vbCrLf & vbCrLf & _
                                     "%2" & vbCrLf & _
                                     "%3" & vbCrLf & vbCrLf & _
                                     "%4" & vbCrLf & _
                                     "%5" & vbCrLf & vbCrLf & _
                                     "Would you like to replace the file in [%6] with the file from [%7]?", "DDF_EXISTENCE_PROMPT")

        'Parameter format mask label
        AppendLabel(oModule, "%1 has been configured to expect this field entered with a format mask of %2 but will still accept any values which are valid for the data type.", "PARAM_FORMAT_HINT")

        ' %1 appears twice, after "in" and before "security permissions", so one value fills both
        ' places.
        AppendLabel(oModule, "You currently do not have access to this report in %1. Contact your system administrator regarding %1 security permissions.", "SECURITY_CUSTOM_ACCESS_DENIED_MESSAGE")
        'Licensing Labels
        AppendLabel(oModule, "License Manager", "LICENSE_MANAGER")
        ' Licensing screen captions. LICENCES, LICENCE_TYPE and ASSIGNED_LICENCE spell licence in
        ' the key but license in the text.
        AppendLabel(oModule, "Licensed", "LICENSED")
        AppendLabel(oModule, "Licenses", "LICENCES")
        AppendLabel(oModule, "User", "USER")
        AppendLabel(oModule, "License Type", "LICENCE_TYPE")
        AppendLabel(oModule, "Assigned Licenses", "ASSIGNED_LICENCE")
        AppendLabel(oModule, "Workstation", "WORKSTATION")
        AppendLabel(oModule, "Add", "ADD")
        AppendLabel(oModule, "Change", "CHANGE")
        AppendLabel(oModule, "Delete", "DELETE")
        AppendLabel(oModule, "Add License", "ADD_LICENSE")
        'Report launch labels
        AppendLabel(oModule, "Enter Report Parameters", "ENTER_REPORT_PARAMETERS")
        'Bulk Import/Update Reports
        AppendLabel(oModule, "Bulk Import/Update Reports", "BULK_IMPORT_MSG_HEAD")
        ' Both "no files" texts take the top folder as %1 after "below", with no brackets.
        AppendLabel(oModule, "Bulk Import Succeeded", "BULK_IMPORT_SUCEEDED")
        AppendLabel(oModule, "There are no files in the folders below %1 to import.", "BULK_IMPORT_NO_IMPORT_REPORT_FILES")
        AppendLabel(oModule, "There are no new files in the folders below %1 to import.", "BULK_IMPORT_NO_NEW_IMPORT_REPORT_FILES")
        'License counting label
        AppendLabel(oModule, "Report Manager Licenses", "REP_MAN_LICENCE_COUNT")
        'Lookup labels
        AppendLabel(oModule, "SQL Statement Defined", "OBJ_LOOKUP_SQL_DEFINED")
        ' Lookup kinds. Each "(Code & Desc Pair)" variant repeats a plain caption and adds that
        ' suffix in parentheses.
        AppendLabel(oModule, "SQL Statement Defined (Code & Desc Pair)", "OBJ_LOOKUP_SQL_DEFINED_CODE_DESC_PAIR")
        AppendLabel(oModule, "Text File", "OBJ_LOOKUP_TEXT_FILE")
        AppendLabel(oModule, "Comma Seperated List", "OBJ_LOOKUP_COMMA_LIST")
        AppendLabel(oModule, "SQL Statement Defined Multiselect", "OBJ_LOOKUP_SQL_DEFINED_MULTI_SELECT")
        AppendLabel(oModule, "SQL Statement Defined Multiselect (Code & Desc Pair)", "OBJ_LOOKUP_SQL_DEFINED_MULTI_SELECT_CODE_DESC_PAIR")
        AppendLabel(oModule, "Direct from Container", "OBJ_LOOKUP_DIRECT_CONTAINER")
        AppendLabel(oModule, "Customised SQL Statement", "OBJ_LOOKUP_CUST_SQL_STATEMENT")
        AppendLabel(oModule, "Customised SQL Statement (Code & Desc Pair)", "OBJ_LOOKUP_CUST_SQL_STATEMENT_CODE_PAIR_DESC")
        AppendLabel(oModule, "Assumed from Base Table", "OBJ_LOOKUP_ASSUMED_FROM_BASE_TABLE")
        'Bulk import explanation messages
        AppendLabel(oModule, vbCrLf & _
                                     "  THIS OPERATION ALLOWS YOU TO BULK IMPORT NEW REPORTS OR UPDATE EXISTING REPORTS. " & vbCrLf & _
                                     "  PLEASE TAKE NOTE OF THE FOLLOWING:" & vbCrLf & vbCrLf & vbCrLf & _
                                     "  - Under [%1] there needs to be subfolders. " & vbCrLf & _
                                     "    eg: [%2Custom Sales Reports]" & vbCrLf & _
                                     "          [%3Sales" & vbCrLf & vbCrLf & _
                                     "  - These subfolders represent actual folders in Report Manager." & vbCrLf & vbCrLf & _
                                     "  - You need to place any .al_ files that will be bulk imported/updated into their relevant subfolders." & vbCrLf & vbCrLf & _
                                     "  - The import process will ensure that the reports contained in the .alx files get imported " & vbCrLf & _
                                     "     into a folder in Report Manager that has the same name as the subfolder defined in" & vbCrLf & _
                                     "     [%4]" & vbCrLf & _
                                     "     If the folder doesn't exist in Report Manager then it will be created." & vbCrLf & vbCrLf & _
                                     "  - If a report with the same name already exists under the folder in Report Manager then" & vbCrLf & _
                                     "    it will be overwritten if the .al_ file is newer than the report creation date or date it was last imported.   " & vbCrLf & vbCrLf & _
                                     "  - Please refer to the help file for a more detailed explanation on Bulk Import/Updating Reports" & vbCrLf & vbCrLf & vbCrLf & _
                                     "  Please click on [YES] to proceed else click [NO] to cancel this operation.", _
                                     "BULK_IMPORT_EXPLANATION_PART1")
        ' The second part is a single space, not empty, while PART1 above carries the whole
        ' explanation with its four markers.
        AppendLabel(oModule, " ", "BULK_IMPORT_EXPLANATION_PART2")


        ' Two paragraphs: a statement, a blank line, then the yes-or-no question.
        AppendLabel(oModule, "The text in the Query has changed." & vbCrLf & vbCrLf & "Would you like to save changes?", "PROMPT_SAVE_QUERY")
        'Report Shortcut
        AppendLabel(oModule, "The Report Shortcut [%1] was created successfully.", "REP_SHORTCUT_CREATED")
        ' Action captions for a report, with no markers.
        AppendLabel(oModule, "Create Report Shortcut", "ACT_CREATE_REPORT_SHORTCUT")
        AppendLabel(oModule, "Export Report", "ACT_EXPORT_REP")
        AppendLabel(oModule, "Schedule Report", "ACT_SCHEDULE_REP")
        'Trial feature labels
        AppendLabel(oModule, "(Trial Feature Expired)", "TRIAL_FEATURE_EXPIRED")
        ' %1 is a day count inside parentheses, so 7 gives "(7 days left in trial)".
        ' TRIAL_FEATURE_EXPIRED above uses the same parenthesised form.
        AppendLabel(oModule, "(%1 days left in trial)", "TRIAL_FEATURE_DAYS_REMAINING")
        'new report type field labels
        AppendLabel(oModule, "Report Functional Type", "REPORT_FUNCTIONAL_TYPE")
        ' Import field captions, named with the REPORT_ prefix like REPORT_FUNCTIONAL_TYPE above
        ' them.
        AppendLabel(oModule, "Target Import Folder", "REPORT_TARGET_IMPORT_FOLDER")
        AppendLabel(oModule, "Target Import Connection", "REPORT_TARGET_IMPORT_CONNECTION")
        AppendLabel(oModule, "Report Internal Revision Number", "REPORT_INTERNAL_REVISION_NUMBER")
        ' %1 appears twice, so one value is both the limit and the count shown: 300 gives
        ' "...maximum allowed of 300 columns. The first 300 have been displayed."
        ' EXCEED_MAXIMUM_TIP further down has the same sentence with 300 written in.
        AppendLabel(oModule, "The query contains more than the maximum allowed of %1 columns. The first %1 have been displayed.", "MAX_COLS_FOR_LISTVIEW")
        '***************************************************************************************************
        'Graphical Free Join: Labels Section
        '***************************************************************************************************
        'case options
        AppendLabel(oModule, "Mixed Case", "OBJ_MIXED_CASE")
        ' Case options for the join tool, one caption per choice.
        AppendLabel(oModule, "Upper Case Only", "OBJ_UPPER_CASE")
        AppendLabel(oModule, "Lower Case Only", "OBJ_LOWER_CASE")
        'this label below is used with the save button tooltip in the FreeJoin control toolbar
        AppendLabel(oModule, "Saves Your Changes", "SAVE_CHANGES_TOOLTIP")
        'CMADD toolbar buttons
        AppendLabel(oModule, "Add Report Display Fields", "CMADD_0_TOOLTIP")
        ' CMADD, CMDUP, CMDDOWN and CMDREMOVE each cover suffixes 0 through 16, 17 keys per
        ' family, with the index just before _TOOLTIP. In all four families, 0 is display fields,
        ' 1 sort fields, 2 filters, 3 and 4 parameters, and 5 through 16 union sub reports, so an
        ' index means the same kind of item across them.
        AppendLabel(oModule, "Add Sort Fields", "CMADD_1_TOOLTIP")
        AppendLabel(oModule, "Add a Filter", "CMADD_2_TOOLTIP")
        AppendLabel(oModule, "Add a Parameter", "CMADD_3_TOOLTIP")
        AppendLabel(oModule, "Add a Parameter", "CMADD_4_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_5_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_6_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_7_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_8_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_9_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_10_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_11_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_12_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_13_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_14_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_15_TOOLTIP")
        AppendLabel(oModule, "Add Union Sub Reports", "CMADD_16_TOOLTIP")
        'CMDUP toolbar buttons
        AppendLabel(oModule, "Moves a Display Field Up (And to the left in the Report)", "CMDUP_0_TOOLTIP")
        ' For display fields, "Up" is worded as moving left in the report, and CMDDOWN_0_TOOLTIP
        ' words "Down" as moving right, tying list order to column order.
        AppendLabel(oModule, "Move a Sort Field up in Priority", "CMDUP_1_TOOLTIP")
        AppendLabel(oModule, "Moves a Filter Up in the Order", "CMDUP_2_TOOLTIP")
        AppendLabel(oModule, "Moves a Parameter Up in the Order", "CMDUP_3_TOOLTIP")
        AppendLabel(oModule, "Moves a Parameter Up in the Order", "CMDUP_4_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_5_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_6_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_7_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_8_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_9_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_10_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_11_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_12_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_13_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_14_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_15_TOOLTIP")
        AppendLabel(oModule, "Moves a Union Sub Report Up in the Order", "CMDUP_16_TOOLTIP")
        'CMDDOWN Toolbar buttons
        AppendLabel(oModule, "Moves a Display Field Down (And to the right in the Report)", "CMDDOWN_0_TOOLTIP")
        ' For sort fields, down means lower priority, matching CMDUP_1_TOOLTIP where up means
        ' higher priority.
        AppendLabel(oModule, "Move a Sort Field down in Priority", "CMDDOWN_1_TOOLTIP")
        AppendLabel(oModule, "Moves a Filter Down in the Order", "CMDDOWN_2_TOOLTIP")
        AppendLabel(oModule, "Moves a Parameter Down in the Order", "CMDDOWN_3_TOOLTIP")
        AppendLabel(oModule, "Moves a Parameter Down in the Order", "CMDDOWN_4_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_5_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_6_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_7_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_8_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_9_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_10_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_11_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_12_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_13_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_14_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_15_TOOLTIP")
        AppendLabel(oModule, "Moves a  Union Sub Report Down in the Order", "CMDDOWN_16_TOOLTIP")
        'CMDREMOVE buttons
        AppendLabel(oModule, "Delete Report Display Fields", "CMDREMOVE_0_TOOLTIP")
        ' CMDREMOVE_0_TOOLTIP says "Delete" while the rest of this family say "Remove" or
        ' "Removes".
        AppendLabel(oModule, "Remove Sort Fields", "CMDREMOVE_1_TOOLTIP")
        AppendLabel(oModule, "Removes Filters", "CMDREMOVE_2_TOOLTIP")
        AppendLabel(oModule, "Removes Parameters", "CMDREMOVE_3_TOOLTIP")
        AppendLabel(oModule, "Removes Parameters", "CMDREMOVE_4_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_5_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_6_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_7_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_8_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_9_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_10_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_11_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_12_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_13_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_14_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_15_TOOLTIP")
        AppendLabel(oModule, "Remove Union Sub Reports", "CMDREMOVE_16_TOOLTIP")
        'CMDSELECT buttons
        AppendLabel(oModule, "Lookup Value", "CMDSELECT_TOOLTIP")
        ' CMDSELECTSYSVAR_TOOLTIP holds the same text as PROMPT_FOR_SYSVAR, and CMDSELECT_TOOLTIP
        ' the same as SELECT_LOOKUP_VAL, each as a separate copy.
        AppendLabel(oModule, "Select System Variable", "CMDSELECTSYSVAR_TOOLTIP")
        'CMDCHANGE buttons
        AppendLabel(oModule, "Select Path", "CMDCHANGE_TOOLTIP")
        'CMDCUSTOMCMD buttons
        AppendLabel(oModule, "Add a Filter", "CMDCUSTOMCMD_TOOLTIP")
        'MNUPNDRSUSP popup menu items
        AppendLabel(oModule, "Unlock Password", "UNLOCK_PASWORD")
        ' MNUKILL_CAPTION and MENUACTIVE_CAPTION are captions for two menu items, ending the task
        ' and bringing it to the front.
        AppendLabel(oModule, "Cancel (End Task)", "MNUKILL_CAPTION")
        AppendLabel(oModule, "Bring To Front", "MENUACTIVE_CAPTION")
        AppendLabel(oModule, "Enter Your SQL Join Here", "PROMPT_ENTER_SQL_JOIN")
        'Picker form label captions
        AppendLabel(oModule, "OK", "PICKER_CMDOK")
        ' Button captions for the picker form, one key each for OK, Cancel, select all and
        ' unselect all.
        AppendLabel(oModule, "Cancel", "PICKER_CMDCANCEL")
        AppendLabel(oModule, "Select All", "PICKER_CMDSELECTALL")
        AppendLabel(oModule, "UnSelect All", "PICKER_CMDUNSELECTALL")
        ' The 300 is written into this text twice rather than taken from a marker.
        ' MAX_COLS_FOR_LISTVIEW above says the same with %1, so changing the limit changes that
        ' text only.
        AppendLabel(oModule, "The query contains more than the maximum allowed of 300 columns. The first 300 have been displayed.", "EXCEED_MAXIMUM_TIP")
        AppendLabel(oModule, "Checking", "CHECK_TEST_PROGRESS")
        AppendLabel(oModule, "Added", "ADDED_TEXT")
        AppendLabel(oModule, "Deleted", "DELETED_TEXT")
        AppendLabel(oModule, "Role", "ROLE_TEXT")
        AppendLabel(oModule, "User", "USER_TEXT")
        'Layout and sheet errors
        AppendLabel(oModule, "The layout {0} requires some column(s) that are missing on the source sheet.", "LAYOUT_MISSING_COLUMNS")
        ' Follows LAYOUT_MISSING_COLUMNS, whose slot is {0}, the .NET composite-format marker that
        ' String.Format fills with its first argument, a different form from the %n markers in the
        ' other texts. This entry is a lead-in ending in a colon, ahead of the column names.
        AppendLabel(oModule, "The column(s) are:", "LAYOUT_COLUMN_LIST")
        ' Doubled quotes give one quote each, so the option name shows as "Select Multiple Items".
        AppendLabel(oModule, "You are unable to use the ""Select Multiple Items"" option due to Pivot Table limitations.", "SELECT_MULTIPLE_ITEMS_ERROR")
        ' "Name" and "Type" repeat CAP_NAME and CAP_TYPE as separate copies under property-label
        ' keys.
        AppendLabel(oModule, "Name", "REPORT_NAME_PROPERTY_LABEL")
        AppendLabel(oModule, "Type", "REPORT_TYPE_PROPERTY_LABEL")
        'Menu caption for batch run mode 2
        AppendLabel(oModule, "Run Report Batch (Mode 2)", "RUN_REPORT_BATCH_MODE2")
        ' The description and caption for a locked report go together, the caption telling the
        ' user to make a copy before editing.
        AppendLabel(oModule, "This report has been locked with the 'Report Locked' option switched on, to prevent it from being modified.", "REPORT_LOCKED_DESCRIPTION_LABEL")
        AppendLabel(oModule, "To Edit This Report You Must Make a Copy", "REPORT_LOCKED_CAPTION")
        'GUI labels
        AppendLabel(oModule, "Report Displays Fields/Columns", "LISTDISPLAY_0_TOOLTIP")
        ' Tooltip for the sort toggle, matching STAT_TOGGLE_SORT above.
        AppendLabel(oModule, "Toggles the Sort Order of the Selected Sort Field", "CMDTOGGLESORT")
        'Details tab labels
        AppendLabel(oModule, "Integration Partner Details", "TAB_DETAILS_INTEGRATION_PATRNER_LABEL")
        ' Captions for the tabs of the details screen, one key each.
        AppendLabel(oModule, "Repository Details", "TAB_DETAILS_REPOSITORY_DETAILS_LABEL")
        AppendLabel(oModule, "Features", "TAB_DETAILS_INTEGRATION_FEATURES_LABEL")
        AppendLabel(oModule, "Licensing", "TAB_DETAILS_LICENSING_LABEL")
        ' The texts of this entry and the next are @-delimited tokens of the form
        ' PROMPT_ENTER_PASS_TH_VAR_CODE_DETAIL describes for pass-through codes, not wording for
        ' display. Editing one changes the exact token text.
        AppendLabel(oModule, "@REPORTNAME@", "TEXT_TO_REPLACE_REPORTNAME")
        AppendLabel(oModule, "@REPORTDESC@", "TEXT_TO_REPLACE_REPORTDESCRIPTION")
        ' The three dots come before "More", so the caption starts with the dots.
        AppendLabel(oModule, "...More", "CLICK_MORE")
        ' The password prompt and its confirmation are separate keys, the second asking for the
        ' same password again.
        AppendLabel(oModule, "Enter an Unlock Password", "ENTER_UNLOCK_PASSWORD")
        AppendLabel(oModule, "Please confirm the password", "CONFIRM_UNLOCK_PASSWORD")
        AppendLabel(oModule, "Report Locked", "REPORT_LOCKED")
        AppendLabel(oModule, "Go to Sub Report", "GO_TO_SUB_REPORT")
        AppendLabel(oModule, "Omit from Group By", "OMIT_FROM_GROUP_BY")
        AppendLabel(oModule, "Apply Aggregate", "APPLY_AGGREGATE")
        AppendLabel(oModule, "Report Template", "REPORT_TEMPLATE")
        ' Lower case with no end mark, so it reads as a fragment after a folder name, such as
        ' "C:\Out folder does not exist".
        AppendLabel(oModule, "folder does not exist", "FOLDER_DOES_NOT_EXIST")
        AppendLabel(oModule, "Sample Size", "SAMPLE_SIZE_LABEL")
        ' "Specify" stands alone as a caption, beside SAMPLE_SIZE_LABEL on the line above.
        AppendLabel(oModule, "Specify", "SPECIFY_LABEL")


    End Sub
End Class
