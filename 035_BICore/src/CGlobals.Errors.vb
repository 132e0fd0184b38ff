' Fills the module's error table with every code this class can raise, through one method that
' makes a long run of AppendError calls against the Errors collection of oModule. Each entry pairs
' a code string with a number formed from oModule.ErrOffset plus an offset, so the module name and
' base offset in force while the method runs are stamped onto every entry. Message texts are built
' at the moment each call runs. Parts that come from product-name getters, application info, a
' date formatter or the modIxsaNixAdmin helpers therefore become fixed text in the stored message.
' The %1, %2 and higher markers stay in the stored text exactly as written, because nothing here
' fills them. This method is what puts these entries into the collection, so it has to run before
' any of them can be found there.
Imports System.Reflection
Imports System.IO
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility
Imports PLSERIAL.modGlobal

Partial Friend Class CGlobals


    ''' <summary>
    ''' Registers every error this module can raise. Each call passes four things: a code string, a
    ''' number equal to ErrOffset plus a per-entry offset, the module name and the message text. The
    ''' numbers are relative, so moving the module's ErrOffset shifts them all together. With an
    ''' ErrOffset of 5000, NO_DISPLAY_FIELDS would be 5009 and BRIDGE_COMPONENT_LOAD_ERROR 5371. The
    ''' highest literal offset used is 371, so a new entry that needs a number of its own starts at
    ''' 372. Several offsets are given to more than one code, and each such case is noted where it
    ''' occurs. There is no error handling in this method. If building any message text throws, for
    ''' example in one of the Get_ product-name calls or the modIxsaNixAdmin calls, the run stops
    ''' there and every later entry stays unregistered.
    ''' </summary>
    Public Sub BuildErrorsCollection()
        ' oModule is evaluated once when the With block opens, and every .Errors, .ErrOffset and
        ' .Name below refers to that same object. If oModule is Nothing, the first member access
        ' inside the block throws a NullReferenceException before a single entry is added.
        ' ErrOffset and Name are read again on each call, so every entry carries whatever values
        ' those members hold while this method runs.
        With oModule
            ' Literal offsets start at 1, so with an ErrOffset of 5000 the first code gets 5001.
            ' No literal offset in this method is 0, so ErrOffset itself is not handed out by any
            ' literal entry here.
            Call AppendError(.Errors, "CANT_HOOK_XL", .ErrOffset + 1, .Name, "A windows handle to Excel could not be obtained.")
            Call AppendError(.Errors, "CANT_HOOK_XL_DESK", .ErrOffset + 2, .Name, "A windows handle to the Excel Desktop could not be obtained.")
            ' The markers appear out of numeric order in this text: %1, then %3, then %2, then %4.
            ' A marker's number, not its position in the sentence, identifies it. %4 sits directly
            ' against "Please enter" with no space or line break stored between them. The two
            ' vbCrLf pairs each make an empty line, so the stored text has three paragraphs.
            Call AppendError(.Errors, "INVALID_INPUT", .ErrOffset + 3, .Name, _
                        "The value [%1] specified for the parameter [%3] is not a valid value for the type of data that this field represents." & vbCrLf & vbCrLf & _
                        "The field is defined as a [%2]. " & vbCrLf & vbCrLf & "%4Please enter a valid value.")
            ' %1 and %2 name two different things: the required folder and the template the user
            ' gave. The text asks the user to move or copy the file, and nothing in this method
            ' checks either path.
            Call AppendError(.Errors, "NOT_TEMPLATE_PATH", .ErrOffset + 4, .Name, "Report templates can only be used if they are in the folder [%1]. To use the specified template ([%2]) move or copy it to this folder and then re-specify it.")
            ' %1 stands for a row count inside the sentence. The text itself states that the
            ' update was rolled back. Storing that wording does not roll anything back, so the
            ' statement is only accurate if the raising path has already done so.
            Call AppendError(.Errors, "TOO_MANY_ROWS_UPDATED", .ErrOffset + 5, .Name, "%1 rows were updated where only a single row update was expected. The update has been rolled back.")
            ' %1 appears twice and %2 appears twice, each time inside square brackets. The %2
            ' marker is written as "%2s", so a singular noun put in its place reads as a plural
            ' because of the literal "s" that follows. For example, a value of Folder would read
            ' "[Folders]".
            Call AppendError(.Errors, "DEL_CHILDREN_FIRST", .ErrOffset + 6, .Name, "You cannot delete a [%1] if it contains [%2s]. If you wish to delete this [%1] then delete all its [%2s] first.")
            ' The two vbCrLf constants in the middle give one empty line between the statement
            ' that the file is missing and the advice that follows. The only marker is %1, the
            ' template file name.
            Call AppendError(.Errors, "MISSING_TEMPLATE", .ErrOffset + 7, .Name, "The output template file [%1] for this report is missing." & vbCrLf & vbCrLf & "Either locate the file and respecify it for this report or clear the output template property for this report before running it.")
            ' This entry and NO_DISPLAY_FIELDS on the next line describe the two things the text
            ' says a report needs: a source container and at least one display field. They have
            ' consecutive offsets, 8 and 9.
            Call AppendError(.Errors, "NO_SOURCE_CONTAINER", .ErrOffset + 8, .Name, "No Source Data Container is assigned to the report [%1]. A source Data Container and at least one display field are required for a report. Please assign a Source Data Container to the Report.")
            Call AppendError(.Errors, "NO_DISPLAY_FIELDS", .ErrOffset + 9, .Name, "No Display Fields (Report Columns) are assigned to the report [%1]. Please assign at least one Display Field.")
            ' The offset here is the named constant MOD_ID_XLENTADMIN, not a literal. The literal
            ' offsets on either side are 9 and 11. Whether this entry fills 10 or lands on a
            ' number already used therefore depends only on that constant's value, which is not
            ' set in this method.
            Call AppendError(.Errors, "OBJECTID_NOT_EXIST", .ErrOffset + MOD_ID_XLENTADMIN, .Name, "The [%1] of ID [%2] does not exist.") 'DO NOT CHANGE THE NUMBER
            Call AppendError(.Errors, "FILE_NOT_EXIST", .ErrOffset + 11, .Name, "The file [%1] does not exist. It may have been moved or deleted.")
            Call AppendError(.Errors, "NO_INSTANCES", .ErrOffset + 12, .Name, "There is no instance history to display for the report [%1].")
            Call AppendError(.Errors, "UNKNOWN_AGGREGATOR", .ErrOffset + 13, .Name, "An unknown Aggregate Function has been specified for the field [%1] in the report [%2]. Remove the aggregator or respecify it to fix the report.")
            ' Like OBJECTID_NOT_EXIST, this entry takes its offset from a named constant,
            ' MOD_ID_PL_GENERIC. The literal offsets around it are 13 and 15, so its final number
            ' is ErrOffset plus whatever that constant holds. %1 is placed at the very end, inside
            ' brackets, after a fixed explanation of possible causes.
            Call AppendError(.Errors, "WRITE_PARAM_SHEET", .ErrOffset + MOD_ID_PL_GENERIC, .Name, "Evdavia could not create the parameters on the Second Sheet of the Workbook. Mostl likely this is due to a template assigned to the Report that has no Second Worksheet, has an Invalid Second WorkSheet that cannot be written to or that has objects on the Second Worksheet that can not be overwritten. The error that Excel generated was : - [%1]")
            ' %1 is used twice, once as the workbook being read and once as the workbook to which
            ' a second sheet should be added. Both places therefore show the same value.
            Call AppendError(.Errors, "NO_SHEET_FOR_PARAMS", .ErrOffset + 15, .Name, "The WorkBook [%1] selected to Create the Template from does not have a Second Sheet which is mandatory for a report with a Parameter Sheet Requested. Either change the report option to not include a Parameter Sheet or add a Second Sheet to the WorkBook [%1].")
            ' %1 is the configured maximum and %2 is the number already running, both inside
            ' brackets. With a maximum of 3 and 3 running, the text reads that 3 are allowed and 3
            ' are already running.
            Call AppendError(.Errors, "MAX_RUN_EXCEED", .ErrOffset + 16, .Name, "Evdavia has been configured to run a maximum of [%1] concurrent reports. There are already [%2] reports running. Either wait for one to complete or cancel one before attempting to run the report.")
            Call AppendError(.Errors, "HIDE_BUT_ONLY_1_SHEET", .ErrOffset + 17, .Name, "The running Report [%1] has the option set to Hide the Source Data Sheet, however the Output Workbook only has one sheet. Either add more sheets to the template if one is assigned or disable the option on the report before running it.")
            Call AppendError(.Errors, "DLL_NOT_REGISTERED", .ErrOffset + 18, .Name, "[%1] is not registered on this workstation. Please register the component before running Evdavia. It might be that the Client Installation has not been run on this machine.")
            ' The message is three concatenated paragraphs joined with pairs of vbCrLf. The last
            ' paragraph carries %1, %2 and %3 and tells the user to press No. The text asks a
            ' yes-or-no question, but the choice of buttons is not set by this entry.
            Call AppendError(.Errors, "DONGLE_EXPIRED", .ErrOffset + 19, .Name, "The Evdavia Enabling Dongle on this Workstation has expired and Evdavia will not function until a new one is installed." & vbCrLf & vbCrLf & _
                        "Would you like to launch the Update Tool so that you can install the existing Dongle file (and any other updates) from your update area now?" & vbCrLf & vbCrLf & _
                        "Note that if Evdavia has not yet been %1 then you will first need to %2 before performing the update. In this case press No and follow the instructions on %3 in the Evdavia Help File.")
            Call AppendError(.Errors, "DONGLE_HACK_ALERT", .ErrOffset + 20, .Name, "The Evdavia Dongle File is invalid. A Hack Alert has been raised. If this continues Evdavia will destroy itself permanently.")
            ' A fixed message with no markers. Nothing in this method computes or compares a
            ' serial number; it only stores the wording for code 21.
            Call AppendError(.Errors, "INVALID_SERIAL_HASH", .ErrOffset + 21, .Name, "The serial number does not check out correctly. Please contact your dealer to rectify the problem.")
            ' %1 appears six times and %3 three times, and %2 appears once. The final paragraph,
            ' after two vbCrLf constants, is a question, so this text is written to be shown with
            ' a yes-or-no choice.
            Call AppendError(.Errors, "NOT_SERIALISED", .ErrOffset + 22, .Name, "%1 has not been %2. Please ask your %1 Administrator to %3 %1 for use. If you are the %1 Administrator then you may attempt to %3 %1. " & vbCrLf & vbCrLf & "Would you like to attempt to %3 %1 now?")
            Call AppendError(.Errors, "NO_SERIAL", .ErrOffset + 23, .Name, "There is no Serial Number assigned to the company [%1] please assign one before performing serialization.")
            Call AppendError(.Errors, "ERR_NO_COMPANY", .ErrOffset + 24, .Name, "A company must be created before Serialization can be performed. The request has been aborted.")
            Call AppendError(.Errors, "ZERO_LIC", .ErrOffset + 25, .Name, "The license check returned a zero license count. Please ask an Administrator to serialize Evdavia.")
            ' The markers again appear out of order: %2 comes first, then %1, then %3, and %3 is
            ' used twice. The text tells the user to press yes, so it is worded for a yes-or-no
            ' prompt.
            Call AppendError(.Errors, "DECRYPT_FAIL", .ErrOffset + 26, .Name, "The %2 Check failed. It is possible that %1 has not been correctly %3 or that it has been but this workstation is still using an old license (Dongle) file. To update your license file you can run the Update Client Libraries function. To do this now press yes. If Evdavia needs to be re-%3 please ask your Administrator to perform this function.")
            Call AppendError(.Errors, "INVALID_LIC_COUNT", .ErrOffset + 27, .Name, "The &2 Check failed due to an invalid license count. It is possible that %1 has not been correctly %3. Please ask your Administrator to rectify the problem.")
            ' %1 is a workstation name and %2 a licensed count. The next three entries, offsets 29
            ' to 31, cover related workstation licensing states, each with its own number.
            Call AppendError(.Errors, "LICENCE_OVERFLOW", .ErrOffset + 28, .Name, "An attempt to licence the Workstation [%1] resulted in a license overflow. Evdavia has been licensed for [%2] workstations. Please contact your Administrator to rectify the problem.")
            Call AppendError(.Errors, "LICENCES_USED", .ErrOffset + 29, .Name, "All the Evdavia Workstation licenses are currently assigned to other workstations. Either ask your administrator to obtain more licenses or to un-license an existing workstation.")
            Call AppendError(.Errors, "TOO_MANY_WS_LICENCES", .ErrOffset + 30, .Name, "There are [%1] workstations currently claiming to be licensed but there are only [%2] available licenses. Please ask your Administrator to rectify the problem.")
            Call AppendError(.Errors, "WS_BARRED", .ErrOffset + 31, .Name, "The workstation [%1] has been barred for use by the Evdavia Administrator.")
            ' The error text of the server is placed last, after " - " and a vbCrLf, inside
            ' brackets and followed by a full stop.
            Call AppendError(.Errors, "HTTP_SERVER_ERROR", .ErrOffset + 32, .Name, "The Update server returned an error. It may be that the server is experiencing problems. Either try again later or contact support. The error was: - " & vbCrLf & " [%1].")
            ' This code gets the same offset, 32, as HTTP_SERVER_ERROR above. With an ErrOffset of
            ' 5000 both are 5032, so the code string is the only thing that tells the two apart.
            ' The whole text is just %1, so the message is exactly whatever replaces that marker.
            Call AppendError(.Errors, "HTTP_CLIENT_ERROR", .ErrOffset + 32, .Name, "%1")
            Call AppendError(.Errors, "UNREACHABLE_SERVER", .ErrOffset + 33, .Name, "The Update server [%1] is unreachable. Make sure that you re connected to the internet.")
            Call AppendError(.Errors, "UPD_SERVER_AUTH_FAIL", .ErrOffset + 34, .Name, "Authentication with the update server failed. Please check that the password supplied is correct.")
            Call AppendError(.Errors, "REGISTRATION_FAILED", .ErrOffset + 35, .Name, "Registration of the file [%1] failed. Please rectify the problem before continuing to use Evdavia.")
            Call AppendError(.Errors, "CANT_DELETE", .ErrOffset + 36, .Name, "An error occurred while attempting to delete the file [%1]. The native error was [%2].")
            Call AppendError(.Errors, "CANT_COPY", .ErrOffset + 37, .Name, "An error occurred while attempting to copy the file [%1] to [%2]. The native error was [%3].")
            Call AppendError(.Errors, "INVALID_PRODUCT_SERIAL", .ErrOffset + 38, .Name, "The server reported that the serial number [%1] for the company [%2] is invalid. Please correct the problem before performing %3.")
            Call AppendError(.Errors, "NO_DONGLE_INSTALLED", .ErrOffset + 39, .Name, "There is no Evdavia Enabling Dongle on this Workstation. This file is required to run Evdavia. Would you like to launch the Update Tool so that you can get a new Dongle file (and any other updates) from your update area now?")
            ' Offsets 40 and 41 are a cancel-and-fail pair with short fixed texts. Other cancel
            ' messages later in the method use their own offsets: 43, 44, 62, 63, 69, 96 and 99.
            Call AppendError(.Errors, "DEALER_AUTHENTICATION_CANCELLED", .ErrOffset + 40, .Name, "Logon Cancelled.")
            Call AppendError(.Errors, "DEALER_AUTHENTICATION_FAILED", .ErrOffset + 41, .Name, "Dealer Logon Failed.")
            Call AppendError(.Errors, "REGSVR32_MISSING", .ErrOffset + 42, .Name, "The file [%1] is missing and is neccessary to perform the selected function. Please ask your Administrator to rectify the problem and then try again.")
            Call AppendError(.Errors, "CANCELLED_PICKLIST", .ErrOffset + 43, .Name, "Operation Cancelled.")
            Call AppendError(.Errors, "LIC_DELETE_ABORTED", .ErrOffset + 44, .Name, "Delete Operation Cancelled.")
            Call AppendError(.Errors, "NO_LOGGED_IN_WS", .ErrOffset + 45, .Name, "There appears to be a problem with the serialization information. Please close the License Manager and try run it again.")
            ' The expected syntax is not written into the message. It goes into %1, which sits on
            ' its own line after a vbCrLf.
            Call AppendError(.Errors, "INVALID_PICKLIST_OR_PROMPT", .ErrOffset + 46, .Name, "The PICKLIST or PROMPT item that has been set for the Connection is invalid. Please check that the syntax is correct. The syntax follows: - " & vbCrLf & "%1")
            Call AppendError(.Errors, "DELETED_EXPR_REFERENCED", .ErrOffset + 47, .Name, "A Report Field [%1] refers to an Expression that has been deleted. The report is unusable in this state. Please remove invalid fields to repair the report.")
            Call AppendError(.Errors, "ERROR_RUNNING_MACRO", .ErrOffset + 48, .Name, "An error occurred while attempting to run the macro [%1]. The error was [%2]. You may allow the report to continue running but it may be incomplete or incorrect due to the macro failing. ")
            Call AppendError(.Errors, "ERROR_GENERATING_OUTPUT", .ErrOffset + 49, .Name, "An error occurred while attempting to save the output to [%1]. The error was [%2]. ")
            Call AppendError(.Errors, "EMPTY_FILE_DOWNLOADED", .ErrOffset + 50, .Name, "The download file [%1] is empty and the download has been aborted. Please check that your internet connection is functioning correctly.")
            ' The example in the text is fixed wording. The text names the accepted shape of an
            ' extender call: DLLNAME.OBJECT.METHODNAME followed by a bracketed argument list.
            Call AppendError(.Errors, "INVALID_EXTENDER_CALL", .ErrOffset + 51, .Name, "Attempted to execute an invalid extender call. Extenders must be specified in the format DLLNAME.OBJECT.METHODNAME(Param1,Param2) (e.g. PLPLUGA.A.TestMe(Hello)")
            Call AppendError(.Errors, "CALLEE_UNAUTHORISED", .ErrOffset + 52, .Name, "The called Add-In [%1] failed to authenticate correctly with Evdavia and hence will not be run. Make sure that the Add-In is from a trusted source and can be used with Evdavia.")
            Call AppendError(.Errors, "EXPRESSION_IN_USE", .ErrOffset + 53, .Name, "The expression you are trying to delete is being used by one or more reports. Please remove it from the reports before trying to delete it.")
            Call AppendError(.Errors, "CONTAINER_IN_USE", .ErrOffset + 54, .Name, "The container you are trying to delete is being used by one or more reports. Please delete these reports before trying to delete this container: - " & vbCrLf & "%1")
            ' %2 and %3 are the downloaded and expected byte counts. With 1000 bytes downloaded
            ' and 2048 expected, the closing sentence would read that the file download was 1000
            ' bytes but was expected to be 2048 bytes. %1 is the file name.
            Call AppendError(.Errors, "WRONG_SIZE_FILE_DOWNLOADED", .ErrOffset + 55, .Name, "The download file [%1] is not the expected size. The the download has been aborted. Please check that your internet connection is functioning correctly. (The file download was %2 bytes but was expected to be %3 bytes).")
            Call AppendError(.Errors, "PROXY_AUTHENTICATION_CANCELLED", .ErrOffset + 56, .Name, "Proxy Logon Cancelled.")
            Call AppendError(.Errors, "INVALID_TEL_PIN", .ErrOffset + 57, .Name, "Invalid Pin Number [%1]. Please check that the information you have entered including your License count is correct before trying again.")
            Call AppendError(.Errors, "SERIAL_ATTEMPT_EXCEED", .ErrOffset + 58, .Name, "You have attempted to serialize more than %1 times. Please shutdown and restart Evdavia before attempting to re-serialize. A software intrusion exception has been raised. Please note that continued failed attempts to serialize may result in Evdavia Software being disabled.")
            Call AppendError(.Errors, "EVDAVIA_LIBRARY_NOT_REGISTERED", .ErrOffset + 59, .Name, "The Evdavia Library [%1] is not installed or registered or an out of date version is installed. Please install this component before trying to perform the selected function.")
            Call AppendError(.Errors, "DEMO_VER_NO_SERIALISE", .ErrOffset + 60, .Name, "You have chosen to use Evdavia in Demonstration mode. You do not need to serialize Evdavia in this mode.")
            Call AppendError(.Errors, "ERROR_NAMING_RANGES", .ErrOffset + 61, .Name, "An error occurred while attempting to apply named ranges to the Raw Data Sheet. The error was [%1]. The report will continue to run but it may be incorrect.")
            Call AppendError(.Errors, "USER_CANCELLED_IN_COPY", .ErrOffset + 62, .Name, "User cancelled paste.")
            Call AppendError(.Errors, "USER_CANCELLED_OPTION_SELECT", .ErrOffset + 63, .Name, "User cancelled selection.")
            Call AppendError(.Errors, "ITEM_IS_GONE", .ErrOffset + 64, .Name, "Cannot locate the object, it may have been deleted.")
            Call AppendError(.Errors, "MISSING_EXPRESSION", .ErrOffset + 65, .Name, "The Container Expression of ID %1 which the report Column to Column Filter is referring to is missing. Please remove it from the report and try again.")
            ' Pass-through entry: the text is %1 followed by a full stop, so whatever replaces the
            ' marker is shown with "." added after it.
            Call AppendError(.Errors, "HTTP_SERVER_MSG", .ErrOffset + 66, .Name, "%1.")
            Call AppendError(.Errors, "ERROR_REFRESHING_ADDINS", .ErrOffset + 67, .Name, "An error occurred trying to refresh Excel's links to its intalled Add-Ins. The error was [%1]. The report will continue to run but it may be incorrect.")
            Call AppendError(.Errors, "ERROR_SETTING_FORMULA", .ErrOffset + 68, .Name, "An error occurred with setting the formula for the Excel data column [%1] in your report. Please check that the formula is set correctly for this column. The error returned by Excel was [%2]. The report will continue to run but it may be incorrect.")
            Call AppendError(.Errors, "CANCELLED_CLIENT_SEARCH", .ErrOffset + 69, .Name, "Cancelled Search.")
            Call AppendError(.Errors, "USER_ABORTED", .ErrOffset + 70, .Name, "The operation [%1] was aborted by request.")
            Call AppendError(.Errors, "METABASE_UPDATE_ERROR", .ErrOffset + 71, .Name, "An error occurred while applying the Metabase Update [%1]. The error was [%2].")
            ' This entry and DELETEION_COMPLETE on the next line both use offset 72. With an
            ' ErrOffset of 5000 both are 5072, and only the code strings separate a logged
            ' deletion request from a completed one.
            Call AppendError(.Errors, "DELETEION_RQ_CREATED_ABORT_DELETE", .ErrOffset + 72, .Name, "The deletion request has been logged.")
            Call AppendError(.Errors, "DELETEION_COMPLETE", .ErrOffset + 72, .Name, "Delete request successful.")
            ' %1 is the number of parameters passed, %2 the function name and %3 the limit. The
            ' limit is only mentioned in the text; this method does not enforce it. The next entry
            ' uses the same three markers for macros at offset 74.
            Call AppendError(.Errors, "TO_MANY_ADDIN_PARAMS", .ErrOffset + 73, .Name, "There were %1 parameters passed in to the Add-In functions [%2]. There is a limit of %3 parameters allowed.")
            Call AppendError(.Errors, "TO_MANY_MACRO_PARAMS", .ErrOffset + 74, .Name, "There were %1 parameters passed in to the Macro [%2]. There is a limit of %3 parameters allowed.")
            Call AppendError(.Errors, "PLLIB_NOT_REGISTERED", .ErrOffset + 75, .Name, "The core Evdavia Library PLLIB.DLL is not registered on this workstation. It might be that the Client Installation has not been run on this machine. If it has been run then you may allow Evdavia to attempt to register the library now. If this does not work then you will have to register the component manually. Once this has been done then re-run Evdavia. Would you like Evdavia to attempt the library registration now?")
            ' This entry and SAMPLE_OUT_OF_RANGE on the next line share offset 76, so with an
            ' ErrOffset of 5000 both are 5076. The range of 0 to 10000 quoted in the second text
            ' is wording only; no value is checked here.
            Call AppendError(.Errors, "SAMPLE_NOT_NUMERIC", .ErrOffset + 76, .Name, "You nust specify a numeric sample set size.")
            Call AppendError(.Errors, "SAMPLE_OUT_OF_RANGE", .ErrOffset + 76, .Name, "You nust specify a numeric sample set size between 0 and 10000.")
            Call AppendError(.Errors, "LOGON_FAILED", .ErrOffset + 77, .Name, "Logon Failed.")
            ' The mode the user asked for goes in %1, the workstation in %2 and the mode it is
            ' authorised for in %3. All three appear in brackets in that order.
            Call AppendError(.Errors, "UNAUTHORISED_MODE", .ErrOffset + 78, .Name, "You are trying to run Evdavia in the Mode [%1]. This workstation [%2] however has only been authorised to run in Mode [%3]. Please contact your Administrator to rectify the problem.")
            Call AppendError(.Errors, "LOG_DIR_MISSING", .ErrOffset + 79, .Name, "The log file directory [%1] does not exist or cannot be accessed.")
            Call AppendError(.Errors, "INVALID_BILLING_ACTIVATION_DATE", .ErrOffset + 80, .Name, "The Billing Activation Date must be the first of the month and should be set to the first date of the month that follows installation. e.g. If installation and sign off occurred on the 3-Apr-2003 then the Billing Activation Date should be set to 1-May-2003. Please change this and try again.")
            ' Three counts or names fill this text. %1 is the number of display fields, %2 the
            ' report and %3 how many to remove. Because the text says only one field is allowed,
            ' with 4 fields the third marker would be 3.
            Call AppendError(.Errors, "TOO_MANY_DSIPLAY_FIELLDS_FOR_SUBQUERY", .ErrOffset + 81, .Name, "A Sub Query Report may only have one Display Field. There are %1 Display Fields specified for the Sub Query Report [%2]. Please remove %3 of these.")
            ' Pass-through entry: the text is only %1, so the message is the substituted value and
            ' nothing else.
            Call AppendError(.Errors, "PROBLEM_PARSING_SUBQUERY", .ErrOffset + 82, .Name, "%1")
            Call AppendError(.Errors, "SUBQUERY_REPORT_NOT_SUBQUERY_TYPE", .ErrOffset + 83, .Name, "This report is using another report as a Sub Query but the report being used is not of type Sub Query. Please remove the Sub Quey filter and re-add it. The report being referenced is [%1] with ID [%2]")
            Call AppendError(.Errors, "ORPHANED_SUBQUERY", .ErrOffset + 84, .Name, "This report is referencing another report as a Sub Query but the report being referenced does not exist. The ID of the missing report is [%1]")
            ' %1 shows the stored value as it currently stands, inside brackets. The text states
            ' that a valid value is a positive integer, but no parsing happens here.
            Call AppendError(.Errors, "NONNUMERIC_SUBQUERY_ID", .ErrOffset + 85, .Name, "This report is referencing a Sub Query but the ID for the Sub Query has been corrupted. The ID should be a positive integer value. The ID is currently specified as [%1]. Please rectify the problem.")
            Call AppendError(.Errors, "NO_REPORTS_AVAILABLE", .ErrOffset + 86, .Name, "There are no available %1 to choose from. Please create one or more before performing this function.")
            Call AppendError(.Errors, "NO_CHILD_REPORTS_FOR_UNION", .ErrOffset + 87, .Name, "No reports have been specified for inclusion in this Union Report.")
            ' This entry and the next, offsets 88 and 89, name an INI section and key in their
            ' fixed text: [UPDATE] with LIBPATH, and [UPDATE] with CONFIG. %1 is the current
            ' setting. Changing those keys elsewhere would leave these texts out of step.
            Call AppendError(.Errors, "INVALID_UPDATE_REP_FOLDER", .ErrOffset + 88, .Name, "The Update Repository folder specified in the Ixratec.ini file cannot be located. Please check that the folder exists and that the Evdavia.ini setting [LIBPATH] in the [UPDATE] section is valid. The current setting is [%1].")
            Call AppendError(.Errors, "INVALID_UPDATE_INI_FILE", .ErrOffset + 89, .Name, "The Update Configuration file specified in the Ixratec.ini file cannot be located. Please check that the file exists and that the Evdavia.ini setting [CONFIG] in the [UPDATE] section is valid. The current setting is [%1].")
            Call AppendError(.Errors, "CANT_GET_OBJECT", .ErrOffset + 90, .Name, "It was not possible to run an object(%1). It is possible that certain libraries are missing on this workstation. The error returned was [%2].")
            Call AppendError(.Errors, "PLUPDATE_NOT_REGISTERED", .ErrOffset + 91, .Name, "The Software Updating Library PLUPDATE.DLL is not registered on this workstation. Would you like to attempt to register the library now. If this does not work then you will have to register the component manually. Once this has been done then re-run the Update Module." & vbCrLf & vbCrLf & "Would you like to attempt the library registration now?")
            ' The text ends with %2 followed by a separately concatenated "." and sits after two
            ' vbCrLf constants. %1, the function name, is in brackets in the first sentence.
            Call AppendError(.Errors, "ADDIN_MACRO_FORCED_ABORTED", .ErrOffset + 92, .Name, "The function [%1] failed. The error was : " & vbCrLf & vbCrLf & "%2" & ".")
            ' %1 is the keyword that was found. Both this entry and NON_SELECT_SQL on the next
            ' line only hold wording; the detection of keywords or statement type is done by
            ' whatever raises them.
            Call AppendError(.Errors, "DESTRUCTIVE_SQL", .ErrOffset + 93, .Name, "A SQL keyword was detected that could modify the database. The keyword was [%1]. Evdavia has rejected the request.")
            Call AppendError(.Errors, "NON_SELECT_SQL", .ErrOffset + 94, .Name, "The SQL statement is not of type SELECT. It is possible that the SQL could modify the database. Evdavia has rejected the SQL request.")
            Call AppendError(.Errors, "IMP_OUT_MODULE_OUTDATED", .ErrOffset + 95, .Name, "The import/export module (OBVOLOR.DLL) is out of date. An old version may have been registered on the machine or the Application file may have been updated without updating to the compatable version DLL.")
            Call AppendError(.Errors, "LOGON_CANCELLED", .ErrOffset + 96, .Name, "Logon Cancelled.")
            ' Pass-through entry: %1 with a full stop after it, at offset 97.
            Call AppendError(.Errors, "PERVASIVESQL_ERR", .ErrOffset + 97, .Name, "%1.")
            Call AppendError(.Errors, "NO_AVAILABLE_LIC", .ErrOffset + 98, .Name, "Cannot change the license type of the workstation [%1] to [%2] due to the current licensing information. Please modify or delete other licenses to allow this.")
            Call AppendError(.Errors, "USER_CANCELLED", .ErrOffset + 99, .Name, "User Cancelled Operation")
            ' %1 is the checksum value that failed, in brackets. This entry follows the pattern of
            ' INVALID_TEL_PIN at offset 57, which has its own number.
            Call AppendError(.Errors, "INVALID_LIC_CHECKSUM", .ErrOffset + 100, .Name, "Invalid Check Sum [%1]. Please check that the information you have entered including your License count is correct before trying again.")
            Call AppendError(.Errors, "FIELD_CANNOT_BE_BLANK", .ErrOffset + 101, .Name, "The property value [%1] cannot be blank. Please enter a value and then apply the changes.")
            ' A fixed message with no markers. The rule it states, that the total cannot be less
            ' than the sum of three named licence types, is not computed here.
            Call AppendError(.Errors, "LIC_COUNT_DISCONTINUITY", .ErrOffset + 102, .Name, "The license count combination is invalid. The Total Licenses cannot be less than the sum of the Report Viewer (PR1), Report Manager (RMG) and Request Server (WEB) licenses.")
            ' This text uses %2 twice and %1 and %3 once each, with %2 and %3 both attached
            ' directly after "re-". The marker numbers do not follow their order in the sentence.
            Call AppendError(.Errors, "MACHINE_TIME_MOVED_BACK", .ErrOffset + 103, .Name, "A Machine date discontinuity has invalidated %2 details. You will need to re-%3 %1. Please contact your Administrator to perform re-%2.")
            Call AppendError(.Errors, "METABASE_UPD_REQUIRED", .ErrOffset + 104, .Name, "This version of Evdavia requires Metabase Update %1. Please update it by performing Get Software Updates or contact your VAR to have it updated manually.")
            Call AppendError(.Errors, "CLIENTS_NOT_EXPANDED", .ErrOffset + 105, .Name, "You have not retrieved your client list yet. Please retrieve the list before performing this function.")
            Call AppendError(.Errors, "SHEET_DOES_NOT_EXIST", .ErrOffset + 106, .Name, "Sheet number %1 does not exist in the Workbook.")
            Call AppendError(.Errors, "UNION_REP_DELETED_DUE_TO_ERROR", .ErrOffset + 107, .Name, "The Report of ID [%1] in the Union Report failed or was aborted and has caused the Union Report Execution to Abort.")
            Call AppendError(.Errors, "PARAM_AND_DATA_SHEET_CONFLICT", .ErrOffset + 108, .Name, "The Union Report has the Parameters on Second Sheet option selected but also has a Child report specifying that data be output to this sheet. Please rectify the problem before attempting to run the report.")
            Call AppendError(.Errors, "CONTAINER_PROTECTED_MODIFY", .ErrOffset + 109, .Name, "This Container is protected and cannot be modified.")
            Call AppendError(.Errors, "EXPRESSIONS_PROTECTED_MODIFY", .ErrOffset + 110, .Name, "The Expressions in this Container are protected and cannot be modified.")
            Call AppendError(.Errors, "INVALID_UNLOCK_PIN", .ErrOffset + 111, .Name, "The pin code is invalid. Please obtain a valid pin code from the supplier of the container.")
            Call AppendError(.Errors, "UNLOCK_INTRUDER_DETECT", .ErrOffset + 112, .Name, "You have exceeded the limit of allowed failed container unlock attempts. Please shut down Evdavia.")
            Call AppendError(.Errors, "UNSUPPORTED_OLD_METABASE_FORMAT", .ErrOffset + 113, .Name, "Unrecognised file format. Please check that the file is a valid MetaBase update file.")
            Call AppendError(.Errors, "PICTURE_SIZE_EXCEED", .ErrOffset + 114, .Name, "The picture file selected is too large. The maximum size allowed is %1 bytes.")
            ' This is the last entry of the first unbroken block. The entries that follow are
            ' grouped with empty lines between them, but the offsets carry on without restarting
            ' at 116.
            Call AppendError(.Errors, "UNSUPPORTED_LICENSE_LEVEL", .ErrOffset + 115, .Name, "Unsupported license level.")

            ' %1 is the status a request must be in for the operation, shown in round brackets.
            Call AppendError(.Errors, "REQUEST_STATUS_NOT_SHELLED", .ErrOffset + 116, .Name, "The request is in the incorrect status. The request must be in Status (%1) to perform this operation.")
            Call AppendError(.Errors, "REQUEST_DOES_NOT_EXIST", .ErrOffset + 117, .Name, "The request of ID %1 does not exist.")

            ' The three entries in this group, offsets 118 to 120, are fixed texts apart from
            ' none; none of them has a marker.
            Call AppendError(.Errors, "EXCEL_BUSY", .ErrOffset + 118, .Name, "Excel is busy. It may be that a dialog box is open or that a cell is being edited. Please switch to Excel and complete any pending actions and then try again.")
            Call AppendError(.Errors, "ACTIVEX_NOT_LOGGED_ON", .ErrOffset + 119, .Name, "Please logon to the Evdavia Application object before perfoming this operation.")
            Call AppendError(.Errors, "INVALID_EXCEL_RANGE_SPECIFIED", .ErrOffset + 120, .Name, "The Excel Range that you are trying to copy to is invalid. If you have chosen to copy to an active cell and there is no currently active cell then please activate a worksheet cell and try again.")

            ' Offsets 121 to 123 continue the numbering after the empty line above. The empty
            ' lines in this method only group entries visually and have no effect on numbers.
            Call AppendError(.Errors, "PICKLIST_NOT_SUPPORTED_BY_REQUESTOR", .ErrOffset + 121, .Name, "The report references as connection that uses a Connection Picklist. Picklists are not supported by the Evdavia Requestor. Please remove the Picklist from the Connection to rectify the problem.")
            Call AppendError(.Errors, "SOLUTION_DEVELOPER_LICENSE_REQUIRED", .ErrOffset + 122, .Name, "A Solution Developer license is required to run the Solution Branding Manager.")
            Call AppendError(.Errors, "SUB_QUERY_PARAMETER_COUNT_MISMATCH", .ErrOffset + 123, .Name, "A Sub query for the report has more parameters than the parent report and cannot be executed.")

            ' This is the first entry whose text calls other code: Get_EXPRESS_PRODUCT_NAME and
            ' Get_STANDARD_PRODUCT_NAME run now and their results become fixed text. All 126 calls
            ' above are built from literals, constants and oModule members only. %1 remains a
            ' marker for the action the user tried.
            Call AppendError(.Errors, "FUNCTION_UNAVAILABLE_TO_EXPRESS", .ErrOffset + 124, .Name, "You cannot %1 with " & Get_EXPRESS_PRODUCT_NAME & _
                    "." & vbCrLf & vbCrLf & "Please upgrade to " & Get_STANDARD_PRODUCT_NAME & " to use this feature.")
            ' The same two getters are called again, so each entry holds its own copy of the names
            ' as they were returned at this moment. A later change in what those getters return
            ' does not update text that is already stored.
            Call AppendError(.Errors, "EXPRESS_LICENCES_USED", .ErrOffset + 125, .Name, "The single " & Get_EXPRESS_PRODUCT_NAME & " licenses is currently assigned to another workstations. Either your upgrade to " & Get_STANDARD_PRODUCT_NAME & " or move the license to this workstation.")
            ' %1 sits in the middle of the first sentence, directly after "period", with no
            ' brackets around it.
            Call AppendError(.Errors, "TIMEBOMB_HACK_ALERT", .ErrOffset + 126, .Name, "The free trial period %1 has been invalidated. The application cannot continue to function without a valid license.")
            Call AppendError(.Errors, "TIMEBOMB_REG_ERR", .ErrOffset + 127, .Name, "An error occurred while configuring " & Get_EXPRESS_PRODUCT_NAME & ".")
            ' Get_EXPRESS_PRODUCT_NAME is called twice while building this one text, and each
            ' result is concatenated separately. The three paragraphs are divided by pairs of
            ' vbCrLf, and the last paragraph is fixed contact wording.
            Call AppendError(.Errors, "EVAL_LICENSE_EXPIRED", .ErrOffset + 128, .Name, "The default evaluation license for " & Get_EXPRESS_PRODUCT_NAME & _
                        " has expired and the software needs to be enabled online. " & _
                        vbCrLf & vbCrLf & "To extend your evaluation period or to purchase " & Get_EXPRESS_PRODUCT_NAME & _
                        " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & _
                        "To contact us or for more contact information please go to http://www.bi-support.example/contact_us.htm.")
            ' This entry follows FUNCTION_UNAVAILABLE_TO_EXPRESS but takes its first name from
            ' Get_DEMO_PRODUCT_NAME. %1 again stands for the action the user tried.
            Call AppendError(.Errors, "FUNCTION_UNAVAILABLE_TO_EVALUATION", .ErrOffset + 129, .Name, "You cannot %1 with " & Get_DEMO_PRODUCT_NAME & "." & vbCrLf & vbCrLf & "Please upgrade to " & Get_STANDARD_PRODUCT_NAME & " to use this feature.")
            ' The text begins with the result of the getter, not with a literal, so its first word
            ' is whatever that getter returns. %1 is the current workstation name and %2 the
            ' original name.
            Call AppendError(.Errors, "WORKSTATION_NAME_CHANGE_ALERT", .ErrOffset + 130, .Name, Get_EXPRESS_PRODUCT_NAME & " license has been invalidated due to an incorrect workstation name (%1). Please revert to the original machine name (%2) to continue using the unregistered version of " & Get_EXPRESS_PRODUCT_NAME & " or register the product.")
            ' VB6.Format from the compatibility library turns the value of
            ' Get_EXPRESS_DEMO_COMPILE_USAGE_DATE into a two-digit day, the month written out in
            ' full and a four-digit year. Because it is formatted here, the date text is fixed
            ' when this method runs, and the month name follows the culture in force at that
            ' moment. If the getter's value cannot be formatted as a date, the call can throw and
            ' stop every later entry.
            Call AppendError(.Errors, "EXPRESS_COMPILE_DATE_PASSED", .ErrOffset + 131, .Name, "This version of " & Get_EXPRESS_PRODUCT_NAME & " can only be run in unregistered mode up until " & _
                                                                VB6.Format(Get_EXPRESS_DEMO_COMPILE_USAGE_DATE, "dd MMMM yyyy") & _
                                                                ". Please upgrade the software to continue using it in this mode or register the product." & vbCrLf & vbCrLf & _
                                                                "To extend your evaluation period or to purchase " & Get_EXPRESS_PRODUCT_NAME & _
                                                                " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & _
                                                                "To contact us or for more contact information please go to http://www.bi-support.example/contact_us.htm.")
            ' %1 is the company name in brackets. The list of names treated as reserved is not
            ' held in this entry.
            Call AppendError(.Errors, "NOT_A_REAL_COMPANY", .ErrOffset + 132, .Name, "[%1] is a reserved Evdavia company name. You may not perform this action with this company name.")
            ' vbNewLine and vbCrLf are the same carriage-return line-feed constant, so the entries
            ' that use vbNewLine break lines exactly like those that use vbCrLf. %3 names the
            ' connection type or driver.
            Call AppendError(.Errors, "DRIVER_NOT_SUPPORT_SUBQUERY", .ErrOffset + 133, .Name, "The report of name [%1] and id [%2] has Sub Queries defined for it but the underlying Connection Type or Driver [%3] does not support Sub Queries." & _
                            vbNewLine & vbNewLine & "To rectify the problem please remove all Sub Queries from the report.")
            ' This entry has the same three-marker layout as DRIVER_NOT_SUPPORT_SUBQUERY, with
            ' report name, report id and driver as %1 to %3, at the next offset, 134.
            Call AppendError(.Errors, "DRIVER_NOT_SUPPORT_DISTINCT", .ErrOffset + 134, .Name, "The report of name [%1] and id [%2] has the Distinct Rows option set but the underlying Connection Type or Driver [%3] does not support Distinct syntax." & _
                            vbNewLine & vbNewLine & "To rectify the problem please switch off the Show Distict Rows option on the report.")
            Call AppendError(.Errors, "INVALID_PARAM_COUNT", .ErrOffset + 135, .Name, "An invalid number of parameters were supplied to the report.")

            Call AppendError(.Errors, "CANNOT_COPY_PROTECTED_EXPRESSION", .ErrOffset + 136, .Name, "The Expression is locked and cannot be copied.")
            Call AppendError(.Errors, "INCOMPATIBLE_EXPRESSION_TYPE", .ErrOffset + 137, .Name, "The Expression type is incompatible with this Container Type.")

            ' %1 is a count and %2 the list of variable names, shown in round brackets after a
            ' blank line. The stored text ends with a space after the closing bracket and full
            ' stop.
            Call AppendError(.Errors, "UNSPECIFIED_VARIABLE", .ErrOffset + 138, .Name, "The SQL statement contains %1 unsupplied Evdavia Variable(s). If the Variable(s) are Pass Through Variables then please add these as parameters to your reports. If they are Custom System Variable please make sure they have been defined in the Evdavia.ini file." & vbNewLine & vbNewLine & _
                             "The unsupplied Variables are (%2). ")

            Call AppendError(.Errors, "BLANK_CONTAINER_SOURCE", .ErrOffset + 139, .Name, "The Container Source property is blank. Please correct this before adding expressions.")

            ' Eleven pass-through codes, SQL_EXEC_ERROR_0 to SQL_EXEC_ERROR_10 across these
            ' groups, take offsets 140 to 150. Each offset is 140 plus the suffix.
            ' SQL_EXEC_ERROR_7 is 147, for example, so with an ErrOffset of 5000 it is 5147. Every
            ' one of them has the text %1 alone.
            Call AppendError(.Errors, "SQL_EXEC_ERROR_0", .ErrOffset + 140, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_1", .ErrOffset + 141, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_2", .ErrOffset + 142, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_3", .ErrOffset + 143, .Name, "%1")

            ' The empty line above does not restart anything: SQL_EXEC_ERROR_4 continues at offset
            ' 144, right after SQL_EXEC_ERROR_3 at 143.
            Call AppendError(.Errors, "SQL_EXEC_ERROR_4", .ErrOffset + 144, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_5", .ErrOffset + 145, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_6", .ErrOffset + 146, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_7", .ErrOffset + 147, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_8", .ErrOffset + 148, .Name, "%1")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_9", .ErrOffset + 149, .Name, "%1")
            ' SQL_EXEC_ERROR_10 at offset 150 ends the run. The next entry continues at 151.
            Call AppendError(.Errors, "SQL_EXEC_ERROR_10", .ErrOffset + 150, .Name, "%1")

            Call AppendError(.Errors, "DISTRIB_ITEMS_EXIST", .ErrOffset + 151, .Name, "There are distribution items asigned to this payment.  Please delete them first and try again")

            ' The caller's error text %2 is set apart by empty lines on both sides. The fixed
            ' closing sentence states that the report will abort, while ERROR_RUNNING_MACRO at
            ' offset 48 offers to continue instead.
            Call AppendError(.Errors, "ERROR_RUNNING_MACRO_FORCE_ABORT", .ErrOffset + 152, .Name, "An error occurred while attempting to run the macro or add-in function [%1]. The error was :" & _
                             vbNewLine & vbNewLine & _
                             "%2" & vbNewLine & vbNewLine & _
                             "The report will abort.")

            ' This entry takes its product names from Get_INTEGRATED_PRODUCT_NAME_LOW and
            ' Get_INTEGRATED_PRODUCT_NAME_HIGH, not from the getters used at offsets 124 and 129.
            ' The layout is otherwise the same as those two.
            Call AppendError(.Errors, "FUNCTION_UNAVAILABLE_TO_LOW_EDITION", .ErrOffset + 153, .Name, "You cannot %1 with " & Get_INTEGRATED_PRODUCT_NAME_LOW & _
                    "." & vbCrLf & vbCrLf & "Please upgrade to " & Get_INTEGRATED_PRODUCT_NAME_HIGH & " to use this feature.")

            ' The caught error goes into %1, placed between two empty lines so that it stands
            ' apart from the fixed advice before and after it.
            Call AppendError(.Errors, "PVS_NOT_INSTALLED_OR_BROKEN", .ErrOffset + 154, .Name, "Evdavia cannot connect to the Pervasive Client components. It is most likely that they are not installed or not functioning correctly. The error returned was:-" & _
                             vbNewLine & vbNewLine & _
                             "%1" & vbNewLine & vbNewLine & _
                             "Please rectify the problem before running Evdavia.")

            ' NO_DDF_FILES and NO_DAT_FILES have no markers. NO_DAT_FILES_IN_FOLDER at offset 184
            ' later carries the folder as %1 under its own number.
            Call AppendError(.Errors, "NO_DDF_FILES", .ErrOffset + 155, .Name, "There are no DDF files in that folder.")
            Call AppendError(.Errors, "NO_DAT_FILES", .ErrOffset + 156, .Name, "There are no DAT files in that folder.")

            Call AppendError(.Errors, "PRODUCT_NOT_LICENSED_FOR_PASTEL_PARTNER", .ErrOffset + 157, .Name, "The Pastel Business Intelligence Centre module evaluation period has expired. Please contact your Pastel VAR to purchase it.")

            ' Get_INTEGRATED_PRODUCT_NAME is called while this text is built. %1 is the file that
            ' is not installed or registered and %2 the error text, which is placed last after an
            ' empty line.
            Call AppendError(.Errors, "CANT_INSTANTIATE_PASTEL_REG_OBJECT", .ErrOffset + 158, .Name, "An error occurred while trying to check whether the " & Get_INTEGRATED_PRODUCT_NAME & " module is licensed. The file %1 is either not installed or not registered." & _
                    vbCrLf & vbCrLf & "Please rectify the problem and then try again." & vbCrLf & vbCrLf & _
                    "The error that occurred was :- " & vbCrLf & vbCrLf & "%2")

            ' A fixed message with no markers, at offset 159.
            Call AppendError(.Errors, "NO_PERVASIVE_DATABASE_NAME", .ErrOffset + 159, .Name, "A Pervasive Database Name for the pastel company data set does not exist and must be created before you can access the data in this company.")

            ' Offset 160 is used here and again by INTEGRATED_EVAL_LICENSE_EXPIRED, the last call
            ' in this method. With an ErrOffset of 5000 both are 5160, so only their code strings
            ' tell them apart. The getter is called twice in this text.
            Call AppendError(.Errors, "PASTEL_EVAL_LICENSE_EXPIRED", .ErrOffset + 160, .Name, "The evaluation period for the " & Get_INTEGRATED_PRODUCT_NAME & " module has expired." & _
                    vbCrLf & vbCrLf & _
                    "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your Pastel VAR.")

            ' The error text is the only variable part and is placed last, after two vbCrLf
            ' constants.
            Call AppendError(.Errors, "PASTEL_AUTOCONNECT_FAILED_TO_CREATE_DB", .ErrOffset + 161, .Name, "The Pastel Auto Connection system failed to create a link to your data. The error returned was:- " & _
                             vbCrLf & vbCrLf & _
                             "%1")

            ' %1 appears twice, once in the opening sentence and again in the closing advice. %2,
            ' the returned error, sits between them on its own paragraph.
            Call AppendError(.Errors, "ERROR_MIGRATING_SERVER", .ErrOffset + 162, .Name, "An error occurred while trying to initialise the registered installation located at [%1]. The error returned was:- " & _
                             vbCrLf & vbCrLf & _
                             "%2" & vbCrLf & vbCrLf & "Please verify that the registered Pastel server location [%1] exists and is accessible if on a network.")

            Call AppendError(.Errors, "PASTEL_REGISTERED_AREA_NOT_EXIST", .ErrOffset + 163, .Name, "Cannot locate the Pastel registered installation located at [%1].")

            ' %1 comes first in the text, in place of the name of whatever could not create the
            ' report.
            Call AppendError(.Errors, "XL_INSTANTIATE_ERR", .ErrOffset + 164, .Name, "%1 cannot create the report. Microsoft Excel is not currently installed. Install MS Excel.")

            Call AppendError(.Errors, "EVO_DIRECT_LAUNCH_NOT_ALLOWED", .ErrOffset + 165, .Name, "Please launch the Pastel Business Intelligence Centre from within Evolution.")
            ' The three entries at offsets 165 to 167 belong together: a launch restriction, a
            ' failure to read a folder path and a missing folder. The last two put their variable
            ' part after an empty line.
            Call AppendError(.Errors, "EVO_DLL_EXCEPTION_GET_META_PATH", .ErrOffset + 166, .Name, "An error occurred trying to retrieve the MetaData path for the Evolution Company. The error returned was:" & vbCrLf & vbCrLf & "%1")
            Call AppendError(.Errors, "EVO_META_PATH_NOT_EXISTS", .ErrOffset + 167, .Name, "The MetaData folder specified in the Evolution Company does not exist. Please create it. The folder specified is: " & vbCrLf & vbCrLf & "%1")

            Call AppendError(.Errors, "TRIAL_PERIOD_EXPIRED", .ErrOffset + 168, .Name, "The trial license has expired. To obtain a license please contact your reseller.")
            ' The caught error text goes in %1, after " - " and an empty line.
            Call AppendError(.Errors, "MIGRATE_EVO_TIME_BOMB", .ErrOffset + 169, .Name, "An error occurred migrating the trial period for BICEvolution. The error was: - " & vbCrLf & vbCrLf & "%1")

            ' Pass-through entry: the text is only %1.
            Call AppendError(.Errors, "ALR_DEFINED_ERROR", .ErrOffset + 170, .Name, "%1")

            ' The file name %1 appears once, in brackets, and the rest is three fixed sentences
            ' split by pairs of vbCrLf.
            Call AppendError(.Errors, "ALR_FILE_MISSING", .ErrOffset + 171, .Name, "The upgrade file [%1] does not exist. " & vbCrLf & vbCrLf & "The file is required to perform the upgrade." & vbCrLf & vbCrLf & "Please ensure the file exists before trying to perform the upgrade.")

            ' This entry is built like the one at offset 160, with Get_INTEGRATED_PRODUCT_NAME
            ' called twice, and has its own number, 172.
            Call AppendError(.Errors, "PASTEL_EVAL_LICENSE_BYPASSED", .ErrOffset + 172, .Name, "The evaluation period for the " & Get_INTEGRATED_PRODUCT_NAME & " module has been bypassed." & _
                    vbCrLf & vbCrLf & _
                    "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your Pastel VAR.")

            ' This entry is built like EVAL_LICENSE_EXPIRED at offset 128, with
            ' Get_EXPRESS_PRODUCT_NAME called twice, and has its own number, 173.
            Call AppendError(.Errors, "EVAL_LICENSE_BYPASSED", .ErrOffset + 173, .Name, "The default evaluation license for " & Get_EXPRESS_PRODUCT_NAME & _
                        " has been bypassed and the software needs to be enabled online. " & _
                        vbCrLf & vbCrLf & "To extend your evaluation period or to purchase " & Get_EXPRESS_PRODUCT_NAME & _
                        " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & _
                        "To contact us or for more contact information please go to http://www.bi-support.example/contact_us.htm.")

            Call AppendError(.Errors, "TRIAL_PERIOD_BYPASSED", .ErrOffset + 174, .Name, "The trial license has been bypassed. To obtain a license please contact your reseller.")


            ' TIMEBOMB_PERMISSION_ERROR and the next entry are pass-through codes with the text %1
            ' alone. They have separate offsets, 175 and 176, so the number as well as the code
            ' separates them.
            Call AppendError(.Errors, "TIMEBOMB_PERMISSION_ERROR", .ErrOffset + 175, .Name, "%1")
            Call AppendError(.Errors, "TIMEBOMB_CREATE_PERMISSION_ERROR", .ErrOffset + 176, .Name, "%1")

            ' The returned error goes in %1 at the very end, after an empty line. The file name in
            ' the fixed text is part of the wording only.
            Call AppendError(.Errors, "COULD_NOT_WRITE_TO_SVD", .ErrOffset + 177, .Name, "It was not possible to write to the MetaData Repository." & vbCrLf & vbCrLf & _
                    "Please make sure that there are sufficient user permissions on the evdavia.svd file and that the file attributes are not set to read only." & vbCrLf & vbCrLf & _
                    "The error returned was: " & vbCrLf & vbCrLf & _
                    "%1")

            Call AppendError(.Errors, "SVD_MISSING", .ErrOffset + 178, .Name, "It was not possible to connect to the MetaData Repository." & vbCrLf & vbCrLf & _
                    "Please make sure that the evdavia.svd file exists.")

            ' Get_INTEGRATED_PRODUCT_NAME is called twice while this text is built. The entry has
            ' no markers, so all of its text is fixed once this method has run.
            Call AppendError(.Errors, "PASTEL_EVAL_LICENSE_TEMINAL_SERVER", .ErrOffset + 179, .Name, "The " & Get_INTEGRATED_PRODUCT_NAME & " cannot be run in evaluation mode on Windows Terminal Server." & vbCrLf & vbCrLf & _
                            "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your Pastel VAR.")

            ' The text starts with the getter's result, as at offset 130, and calls
            ' Get_EXPRESS_PRODUCT_NAME twice in all.
            Call AppendError(.Errors, "EVAL_LICENSE_TEMINAL_SERVER", .ErrOffset + 180, .Name, Get_EXPRESS_PRODUCT_NAME & " has been bypassed and the software needs to be enabled online. " & _
                        vbCrLf & vbCrLf & "To purchase " & Get_EXPRESS_PRODUCT_NAME & _
                        " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & _
                        "To contact us or for more contact information please go to http://www.bi-support.example/contact_us.htm.")

            Call AppendError(.Errors, "TRIAL_PERIOD_INVALID_ON_TERMINAL_SERVER", .ErrOffset + 181, .Name, "The Trial license cannot be used on a Terminal Server Installation. To obtain a valid license please contact your reseller.")

            Call AppendError(.Errors, "NO_DDF_FILE_PATH_SUPPLIED", .ErrOffset + 182, .Name, "No DDF file path was supplied.")

            ' This entry uses four markers. %1 names the files, %2 the source folder, %3 the
            ' target folder and %4 the error, which sits in a paragraph of its own before the
            ' closing advice.
            Call AppendError(.Errors, "COPY_DDF_ERROR", .ErrOffset + 183, .Name, "An error occurred copying the DDF files (%1) from the folder [%2] into the folder [%3]." & vbCrLf & vbCrLf & "The error was: - " & vbCrLf & vbCrLf & "%4" & vbCrLf & vbCrLf & _
                    "You can manually copy these files across to rectify the problem if you are experiencing permission problems.")

            Call AppendError(.Errors, "NO_DAT_FILES_IN_FOLDER", .ErrOffset + 184, .Name, "There are no DAT files in the folder [%1].")

            Call AppendError(.Errors, "OLD_ISACTREG_VERSION", .ErrOffset + 185, .Name, "An old version of IsActReg.dll appears to be installed. This version of the BIC cannot function without an updated version.")

            Call AppendError(.Errors, "CUBE_DATA_SHEET_CONFLICT", .ErrOffset + 186, .Name, "The Union Report has a Cube Sub Report that outputs data to the same sheet as another Sub Report.  A Cube Sub Report cannot output data to the same worksheet as another Sub Report, it must output data to a new sheet. Please rectify the problem before attempting to run the report.")

            ' Two string pieces joined by & across a line continuation form the text. The INI
            ' section [CUBE] and the key [DefaultCubeFilePath] are fixed wording, and %1 is the
            ' current value.
            Call AppendError(.Errors, "INVALID_CUBE_INI_FILE", .ErrOffset + 187, .Name, "The file path specified in the INI file is invalid.  Please check the Evdavia.ini setting " & _
                             "[DefaultCubeFilePath] in the [CUBE] section . The current setting is [%1].")

            Call AppendError(.Errors, "INVALID_CUBE_EXT", .ErrOffset + 188, .Name, "The file [%1] is not a valid Cube File.  Cube files have an extension of [.cub].")

            Call AppendError(.Errors, "INVALID_CMDLINE_PARAM", .ErrOffset + 189, .Name, "The command line parameters supplied are invalid.  Please rectify the problem before running Evdavia.")

            ' This text is split over three lines. The first break uses an explicit " _" with & at
            ' the start of the next line. The second break follows a trailing & with no underscore
            ' and relies on implicit line continuation. Both forms join into one string
            ' expression.
            Call AppendError(.Errors, "CUBE_OUTPUT_CONFLICT", .ErrOffset + 190, .Name, "A conflict exists.  The cube file [%1] is used by another Cube Definition, [%2]." _
                             & vbCrLf & "Each Cube Definition must output to a unique cub file." & vbCrLf & vbCrLf &
                             "Please change the cub file path and try again.")

            Call AppendError(.Errors, "CUBE_GENERATE_CANCELLED", .ErrOffset + 191, .Name, "Cube generation has been cancelled.")

            ' The three entries at offsets 192 to 194 share one shape: a first line naming the
            ' item in %1, then a vbCrLf and a fixed sentence about the minimum required.
            Call AppendError(.Errors, "CUBEDEF_NO_DIMENSIONS", .ErrOffset + 192, .Name, "The Cube Definition [%1] does not contain any Dimensions." _
                            & vbCrLf & "At least one Dimension must be specified.")

            Call AppendError(.Errors, "CUBEDEF_NO_LEVELS", .ErrOffset + 193, .Name, "The Dimension [%1] does not contain any levels." _
                            & vbCrLf & "At least one level must be specified.")

            Call AppendError(.Errors, "CUBEDEF_NO_MEASURES", .ErrOffset + 194, .Name, "The Cube Definition [%1] does not contain any Measures." _
                            & vbCrLf & "At least one Measure must be specified.")

            ' This entry and METADATA_CREATE_FOLDER_PERMISSION_ERROR on the next call share offset
            ' 195. With an ErrOffset of 5000 both are 5195. Their texts differ only in the first
            ' sentence, and %1 is a folder in both.
            Call AppendError(.Errors, "METADATA_CREATE_PERMISSION_ERROR", .ErrOffset + 195, .Name, "You do not have sufficient privileges to install the MetaData to [%1]. " & _
                    "Please ensure you have read/write access to this folder and then re-launch the application to install the MetaData.")

            Call AppendError(.Errors, "METADATA_CREATE_FOLDER_PERMISSION_ERROR", .ErrOffset + 195, .Name, "You do not have sufficient privileges to create a folder in [%1]. " & _
                              "Please ensure you have read/write access to this folder and then re-launch the application to install the MetaData.")

            ' This entry and AUDIT_PATH_NOT_EXISTS two lines below have the same layout, with the
            ' folder in %1, at consecutive offsets 196 and 197.
            Call AppendError(.Errors, "INSTANCE_PATH_NOT_EXISTS", .ErrOffset + 196, .Name, "The report instance folder [%1] does not exist. Please create the folder.")

            Call AppendError(.Errors, "AUDIT_PATH_NOT_EXISTS", .ErrOffset + 197, .Name, "The report instance audit folder [%1] does not exist. Please create the folder.")

            ' %1 is placed before "version", so it stands in for a word that describes the edition
            ' in use.
            Call AppendError(.Errors, "CANT_PERFORM_FUNCTION_WITH_THIS_VER", .ErrOffset + 198, .Name, "You cannot perform this function with this %1 version of the software. Please obtain a full version of the software to perform this function")

            ' %1 names the version the user should switch to, at offset 199.
            Call AppendError(.Errors, "BUILD_INCOMPATIBLE_WITH_SVD", .ErrOffset + 199, .Name, "This version of the software cannot be used with this set of MetaData. Please use the %1 version of the software to access it.")

            ' A fixed message with no markers, at offset 200.
            Call AppendError(.Errors, "NO_LOOKUP_CSVLIST", .ErrOffset + 200, .Name, "No Comma Seperated list has been entered for the lookup.")

            Call AppendError(.Errors, "CUBES_NOT_SUPPORTED_IN_EXCEL_VERSION", .ErrOffset + 201, .Name, "Cube reports are not supported with this version of Excel.  Please upgrade your Excel to run Cube Reports.")

            ' The two password entries, offsets 202 and 203, have no markers. PASSWORD_TOO_LONG
            ' later at offset 246 is separate, and no length limit is stated in any of them.
            Call AppendError(.Errors, "PASSWORD_CONFIRM_FAIL", .ErrOffset + 202, .Name, "Your confirmation password did not match. Please try again.")

            Call AppendError(.Errors, "PASSWORD_INCORRECT", .ErrOffset + 203, .Name, "Incorrect password.")

            ' NO_OLAP_LIC at 204 is one of several entries with the same "not licensed to allow
            ' use of" wording. The others are NO_ETL_LIC at 256 and NO_SAAS_LIC at 279.
            Call AppendError(.Errors, "NO_OLAP_LIC", .ErrOffset + 204, .Name, "Your Evdavia installation is not licensed to allow use of the OLAP Manager components. Please contact your VAR to rectify this.")

            ' DIRECT_LAUNCH_NOT_ALLOWED has the same text as INVALID_LAUNCH_PASSWORD at offset
            ' 228, but the two have different numbers.
            Call AppendError(.Errors, "DIRECT_LAUNCH_NOT_ALLOWED", .ErrOffset + 205, .Name, "Cannot launch the application directly.")

            Call AppendError(.Errors, "DIRECT_MODULE_LAUNCH_NOT_ALLOWED", .ErrOffset + 206, .Name, "Cannot launch the %1 module from this product.")

            ' The example command line is built from My.Application.Info while this method runs.
            ' The result of WrapPath comes first, then the assembly name with a literal ".exe"
            ' added, so the shown file name always ends in .exe. Doubled quotes in the literals
            ' give single quote characters, which put the path and file name inside quotes before
            ' the -2 switch.
            Call AppendError(.Errors, "NO_AUTOCONNECT_COMPANY_FOLDER", .ErrOffset + 207, .Name, _
                "No autoconnect data folder was specified. A path to a data set must be specified. Please pass the data folder in as a command line parameter in the form -2[Path] e.g." & vbCrLf & vbCrLf & _
                 """" & WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".exe"" -2C:\MyDataFolder")

            ' The example line begins with the assembly name read now from My.Application.Info,
            ' followed by fixed text. The session variable name and the sample folder in the
            ' doubled quotes are literal wording.
            Call AppendError(.Errors, "NO_AUTOCONNECT_COMPANY_FOLDER_COM", .ErrOffset + 208, .Name, _
                "No autoconnect data folder was specified. A path to a data set must be specified. Please pass the data folder in as a session variable to the Application Object. e.g. (Visual Basic 6)" & vbCrLf & vbCrLf & _
                 My.Application.Info.AssemblyName & ".Application.SessionVariable(""@AUTO_CONN_CATALOG@"") = ""C:\MyDataFolder""")

            ' %1 is the data path, in brackets.
            Call AppendError(.Errors, "SPECIFIED_DATA_PATH_DOES_NOT_EXIST", .ErrOffset + 209, .Name, "The Data Path [%1] specified does not exist.")

            ' Get_INTEGRATED_PRODUCT_NAME is called here as in CANT_INSTANTIATE_PASTEL_REG_OBJECT
            ' at offset 158, and the layout with %1 for the file and %2 for the error is the same.
            ' The only textual difference is the missing "the" before the product name.
            Call AppendError(.Errors, "CANT_INSTANTIATE_CALVEFEN_REG_OBJECT", .ErrOffset + 210, .Name, "An error occurred while trying to check whether " & Get_INTEGRATED_PRODUCT_NAME & " module is licensed. The file %1 is either not installed or not registered." & _
                    vbCrLf & vbCrLf & "Please rectify the problem and then try again." & vbCrLf & vbCrLf & _
                    "The error that occurred was :- " & vbCrLf & vbCrLf & "%2")

            Call AppendError(.Errors, "PRODUCT_NOT_LICENSED_FOR_CALVEFEN_VISION", .ErrOffset + 211, .Name, "The Calvefen Business Intelligence Centre module evaluation period has expired. Please contact your Calvefen or your Value Added Reseller to purchase it.")

            ' %1 is the user's level and %2 the report's required level, both in brackets.
            Call AppendError(.Errors, "USER_LEVEL_TO_LOW_FOR_REPORT_RUN", .ErrOffset + 212, .Name, _
                "The user level [%1] is too low to run this report which has a Access Level of [%2] specified. Please logon with a different Access Level to run the report.")

            ' Here %2 is a minimum level, written without brackets before "or greater".
            Call AppendError(.Errors, "USER_LEVEL_TO_LOW_FOR_REPORT_ACTION", .ErrOffset + 213, .Name, _
                "The user level [%1] is too low to perform this function on reports. Please logon with an Access Level of %2 or greater and try again.")

            ' OLD_DLL_VERSION and the next entry share their first paragraph word for word. %1 is
            ' the file, %2 the minimum version and %3 the registered version.
            Call AppendError(.Errors, "OLD_DLL_VERSION", .ErrOffset + 214, .Name, _
                "The version of the registered DLL file [%1] is too old for use with the application. The DLL should be version [%2] or higher. The current registered version is [%3]. Please install and register an updated version of the file.")

            ' This entry adds a second paragraph with %4, the folder of the registered file, and
            ' has its own offset, 215.
            Call AppendError(.Errors, "OLD_DLL_VERSION_PATH_KNOWN", .ErrOffset + 215, .Name, _
            "The version of the registered DLL file [%1] is too old for use with the application. The DLL should be version [%2] or higher. The current registered version is [%3]. Please install and register an updated version of the file." & _
            vbCrLf & vbCrLf & "The current registered version resides in [%4]")

            Call AppendError(.Errors, "NO_LAUNCH_MODE_SPECIFIED", .ErrOffset + 216, .Name, "No Launch Mode Specified.")

            ' %1 is the required file, in brackets. The fixed advice follows after an empty line.
            Call AppendError(.Errors, "VIP_UDD_FILE_MISSING", .ErrOffset + 217, .Name, "The required VIP UDD file [%1] does not exist." & _
            vbCrLf & vbCrLf & "Please make sure the file exists before attempting to use Evdavia.")

            ' %1 and %2 are the current and required maintenance levels. The phrase "or greater"
            ' implies that levels can be ordered, but no comparison is made here.
            Call AppendError(.Errors, "USER_MAINT_LEVEL_TO_LOW_FOR_ACTION", .ErrOffset + 218, .Name, _
                "The Report Maintenance level [%1] is too low to perform this function. Please logon with Report Maintenance Level of [%2] or greater and try again.")

            ' Offsets 219 to 225 are seven "No ... was specified" entries without markers, one for
            ' each value the text names.
            Call AppendError(.Errors, "NO_VIP_DATA_PATH_SPECIFIED", .ErrOffset + 219, .Name, "No VIP Data path was specified.")
            Call AppendError(.Errors, "NO_VIP_COMPANY_SPECIFIED", .ErrOffset + 220, .Name, "No VIP Company Number was specified.")
            Call AppendError(.Errors, "NO_VIP_COMPANY_DSN_SPECIFIED", .ErrOffset + 221, .Name, "No VIP DSN Name was specified.")
            Call AppendError(.Errors, "NO_VIP_ODBC_LOGON_SPECIFIED", .ErrOffset + 222, .Name, "No VIP ODBC Logon was specified.")
            Call AppendError(.Errors, "NO_VIP_ODBC_PASSWORD_SPECIFIED", .ErrOffset + 223, .Name, "No VIP ODBC Logon Password was specified.")
            Call AppendError(.Errors, "NO_VIP_USER_LEVEL_SPECIFIED", .ErrOffset + 224, .Name, "No VIP User Level was specified.")
            Call AppendError(.Errors, "NO_VIP_USER_MAINT_SPECIFIED", .ErrOffset + 225, .Name, "No VIP Maintainence Level was specified.")
            ' %1 is the level given. The range of 1 to 5 stated in the text is wording only; this
            ' entry does not check it.
            Call AppendError(.Errors, "INVALID_VIP_USER_LEVEL_SPECIFIED", .ErrOffset + 226, .Name, "Invalid VIP User Level specified (%1). Level must be inclusively between 1 and 5.")
            ' %1 is the level given. The allowed letters F, V and N are fixed wording in the text.
            Call AppendError(.Errors, "INVALID_VIP_MAINT_LEVEL_SPECIFIED", .ErrOffset + 227, .Name, "Invalid VIP Maintainence Level specified (%1). Level must be F, V OR N.")
            ' This entry has the same fixed text as DIRECT_LAUNCH_NOT_ALLOWED at offset 205. Its
            ' own code and offset, 228, are all that separate the two.
            Call AppendError(.Errors, "INVALID_LAUNCH_PASSWORD", .ErrOffset + 228, .Name, "Cannot launch the application directly.")
            Call AppendError(.Errors, "COULD_NOT_CREATE_VIP_DSN", .ErrOffset + 229, .Name, "Could not create the DSN [%1] for accessing the VIP company.")

            ' The text ends with a question, so it is worded for a yes-or-no prompt. %1 is the
            ' missing component, in brackets.
            Call AppendError(.Errors, "VIP_ODBC_DRIVER_NOT_INSTALLED", .ErrOffset + 230, .Name, _
                "[%1] is not installed." & vbCrLf & vbCrLf & "Would you like to launch the Wizard to help install these?")

            ' %2 comes before %1 in this text, and the stored string ends with two vbCrLf
            ' constants after the list in %1.
            Call AppendError(.Errors, "SOME_VIP_DLLS_ALREADY_EXIST", .ErrOffset + 231, .Name, _
                "Some of the DLL file that the wizard needs to install already exists in [%2]:" & vbCrLf & vbCrLf & "%1" & vbCrLf & vbCrLf)

            ' %1 appears three times and %2 twice, so the driver name and the product being
            ' installed each appear at several places in the text.
            Call AppendError(.Errors, "TRANSOFT_ALREADY_INSTALLED_SO_ABORT", .ErrOffset + 232, .Name, "The %1 drivers are installed on this machine." & vbCrLf & vbCrLf & _
                            "Continuing with the installation of %2 could cause problems with %1. These drivers may be being used by other applications." & vbCrLf & vbCrLf & _
                            "Please contact Support to help you manually install %2")

            ' %1 is the backup target. The text states that the wizard will stop, which describes
            ' the intended outcome; this entry does nothing to the files.
            Call AppendError(.Errors, "COUL_NOT_BACKUP_DLL_FILES", .ErrOffset + 233, .Name, _
                "Could not backup the files to %1. The Wizard will not attempt to install the drivers.")

            ' The text ends with a question, so it is worded for a yes-or-no prompt. It mirrors
            ' VIP_ODBC_DRIVER_NOT_INSTALLED at offset 230.
            Call AppendError(.Errors, "VIP_ODBC_DRIVER_INSTALLED_OVERWRITE", .ErrOffset + 234, .Name, _
                "[%1] is already installed and will be over written if you re-run the wizard." & vbCrLf & vbCrLf & _
                "Would you like to launch the Wizard to re-install these files?")

            Call AppendError(.Errors, "VIP_ODBC_FOLDER_NOT_EXIST", .ErrOffset + 235, .Name, _
                            "The install folder that should contain the VIP ODBC setup files specified [%1] does not exist.")

            ' Get_INTEGRATED_PRODUCT_NAME is called once while this text is built. The entry has
            ' no markers.
            Call AppendError(.Errors, "PRODUCT_NOT_LICENSED_FOR_SYSTEM", .ErrOffset + 236, .Name, "The " & Get_INTEGRATED_PRODUCT_NAME & " module evaluation period has expired. Please contact your reseller to purchase it.")

            ' ERROR_REMOVING_NAMING_RANGES and ERROR_NAMING_RANGES_SPECIFIC differ only in
            ' "remove" and "add". Both put the error in %1 and the range name in %2.
            ' ERROR_NAMING_RANGES at offset 61 is the earlier form, with no range name.
            Call AppendError(.Errors, "ERROR_REMOVING_NAMING_RANGES", .ErrOffset + 237, .Name, "An error occurred while attempting to remove a named range. The error was [%1]." & vbCrLf & vbCrLf & _
                            "RANGE NAME : %2" & vbCrLf & vbCrLf & "The report will continue to run but it may be incorrect.")

            Call AppendError(.Errors, "ERROR_NAMING_RANGES_SPECIFIC", .ErrOffset + 238, .Name, "An error occurred while attempting to add a named range. The error was [%1]." & vbCrLf & vbCrLf & _
                            "RANGE NAME : %2" & vbCrLf & vbCrLf & "The report will continue to run but it may be incorrect.")

            ' The remaining report names go in %1 at the end, after an empty line. Everything
            ' before them, including the menu path, is fixed wording.
            Call AppendError(.Errors, "DEL_CHILDREN_REPORTS_FIRST", .ErrOffset + 239, .Name, "You cannot delete a folder if it contains reports. If you wish to delete this folder then delete all its reports first. If you do not see reports in this folder then it may be because they are hidden. Select the Home object and choose Tools > Show Hidden Reports. Then refresh re-open folder and delete all reports before deleting the folder. The remaining reports in the folder are : " & vbCrLf & vbCrLf & "%1")

            ' %1 is a version and %2 a file type, in brackets.
            Call AppendError(.Errors, "EXCEL_VERSION_DOES_NOT_SUPPORT_FILE_TYPE", .ErrOffset + 240, .Name, "Version %1 of Excel does not support files of type [%2]" & vbCrLf & vbCrLf & _
                "Please upgrade your version of Excel to use this file format.")

            Call AppendError(.Errors, "EXCEL_FILE_FORMAT_NOT_KNOWN", .ErrOffset + 241, .Name, "The specified file format is not known.")

            Call AppendError(.Errors, "EXCEL_PDF_ADDIN_NOT_INSTALLED", .ErrOffset + 242, .Name, "The Office Add-In [SaveAsPDFandXPS] is not installed. Please install it before trying to generate PDF files.")

            ' %1 is the feature and %2 the version in use. The version to upgrade to is written
            ' into the text as a literal.
            Call AppendError(.Errors, "FUNCTION_NOT_SUPPORTED_BY_EXCEL_VERSION", .ErrOffset + 243, .Name, "%1 is not supported by Excel Version %2. Please upgrade to Excel 12 to use this feature.")

            ' %1 is a module name.
            Call AppendError(.Errors, "PASTEL_AUDIT_FIN_STATEMENT_NOT_REGISTERED", .ErrOffset + 244, .Name, "This report can only be used when the %1 Module is licensed. Please contact Pastel to obtain a license for the module.")

            Call AppendError(.Errors, "NO_DSNS_FOR_FILTER", .ErrOffset + 245, .Name, "There are no DSNs for the driver filter specified : [%1].")

            ' PASSWORD_TOO_LONG has no marker, so the maximum length is not part of the message.
            Call AppendError(.Errors, "PASSWORD_TOO_LONG", .ErrOffset + 246, .Name, "The specified password is too long.")

            Call AppendError(.Errors, "CONNECTION_DOES_NOT_EXIST", .ErrOffset + 247, .Name, "The connection named [%1] does not exist.")

            ' The unexpected error goes in %1 after " - " and an empty line.
            Call AppendError(.Errors, "TIMEBOMB_UNEXPECTED_ERROR", .ErrOffset + 248, .Name, "An unexpected error occured while checking the trial period. The error was: - " & vbCrLf & vbCrLf & "%1")

            ' REPORT_OF_CODE_DOES_NOT_EXIST and REPORT_OF_ID_DOES_NOT_EXIST at offset 286 differ
            ' in whether %1 is a code or an Id. REPORT_DOES_NOT_EXIST at offset 364 has yet
            ' another wording.
            Call AppendError(.Errors, "REPORT_OF_CODE_DOES_NOT_EXIST", .ErrOffset + 249, .Name, "The report of code [%1] does not exists in the MetaData set.")

            ' The exception text goes in %1 between two empty lines. The closing sentence, that
            ' the application cannot continue, is fixed wording.
            Call AppendError(.Errors, "ERROR_CHECKING_AUDITOR_REGISTRATION", .ErrOffset + 250, .Name, "An unhandled exception was raised by IsActReg9.dll. The error was:- " & vbCrLf & vbCrLf & "%1" & vbCrLf & vbCrLf & "The application cannot continue.")

            ' Offsets 251 to 255 form a group of ETL messages. Each takes the unit or script name,
            ' or the error, in %1, and offset 253 also takes the load type in %2.
            Call AppendError(.Errors, "DATA_PUMP_ERROR", .ErrOffset + 251, .Name, "An error occurred executing the ETL Unit. The error was:- " & vbCrLf & vbCrLf & "%1")

            Call AppendError(.Errors, "ETL_TARGET_CONNECTION_NOT_SPECIFIED", .ErrOffset + 252, .Name, "The ETL Unit [%1] does not have Target Connection Specified.")

            Call AppendError(.Errors, "ETL_TARGET_NEEDS_UNIQUE_KEY", .ErrOffset + 253, .Name, "The ETL Unit [%1] requires a Unique Key to be specified as it is of data load type [%2].")

            Call AppendError(.Errors, "ETL_TARGET_KEY_NOT_FOUND", .ErrOffset + 254, .Name, "The specified ETL Target Key [%1] cannot be found and therefor uniqueness cannot be established.")

            Call AppendError(.Errors, "ETL_SCRIPT_EMPTY", .ErrOffset + 255, .Name, "The specified SQL Script [%1] has no SQL statements.")

            Call AppendError(.Errors, "NO_ETL_LIC", .ErrOffset + 256, .Name, "Your Evdavia installation is not licensed to allow use of the ETL Manager components. Please contact your VAR to rectify this.")

            ' A fixed message with no markers. TEMPLATES_FOLDER_ALREADY_EXISTS at offset 355 uses
            ' the same sentence shape and adds %1 after an empty line.
            Call AppendError(.Errors, "METADATA_ALREADY_EXISTS", .ErrOffset + 257, .Name, "A MetaData Set already exists in this folder and cannot be overwritten.")

            ' FIELD_EXPECTS_A_DATE and FIELD_EXPECTS_A_NUMBER both take the offending field in %1
            ' and the receiving field in %2.
            Call AppendError(.Errors, "FIELD_EXPECTS_A_DATE", .ErrOffset + 258, .Name, "The field [%1] is not a date. The field [%2] expects a date value.")

            Call AppendError(.Errors, "FIELD_EXPECTS_A_NUMBER", .ErrOffset + 259, .Name, "The field [%1] is not a number. The field [%2] expects a numeric value.")

            ' NO_DATA_FOR_CUBE is for no rows at all. NO_DATA_FOR_CUBE_MEASURES at offset 325 is
            ' the related case in which rows exist but carry no measure data.
            Call AppendError(.Errors, "NO_DATA_FOR_CUBE", .ErrOffset + 260, .Name, "The underlying Data Container for the Cube Definition returned no rows to populate the cube with.")

            ' %1 is the folder, written without brackets, and %2 the error from trying to create
            ' it, placed after an empty line.
            Call AppendError(.Errors, "CUBE_FOLDER_NOT_EXIST", .ErrOffset + 261, .Name, "The folder %1 where the Cube needs to be created does not exist and could not be created due to error" & vbCrLf & vbCrLf & "%2")

            ' The command text goes in %1 after an empty line.
            Call AppendError(.Errors, "NO_TARGET_FILE_SPECIFIED_FOR_FILECOPY", .ErrOffset + 262, .Name, "No target file specified for the FILECOPY command. The command was " & vbCrLf & vbCrLf & "%1")

            ' This entry and the next, offsets 263 and 264, name the same template property in
            ' single quotes. They differ in whether %1 is a sheet or a range.
            Call AppendError(.Errors, "SPECFIED_SHEET_FOR_RANGE_CLEAR_DOES_NTO_EXIST", .ErrOffset + 263, .Name, "The sheet [%1] that was specified in the 'Clear Additional Ranges on Save Excel Template' property does not exist.")

            Call AppendError(.Errors, "SPECFIED_RANGE_FOR_RANGE_CLEAR_DOES_NTO_EXIST", .ErrOffset + 264, .Name, "The range [%1] that was specified in the 'Clear Additional Ranges on Save Excel Template'  property does not exist.")

            ' ALC_DATE_DIM_TABLE_DOES_NOT_EXIST and ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST at offset
            ' 298 have identical texts, so only their codes and numbers distinguish them.
            Call AppendError(.Errors, "ALC_DATE_DIM_TABLE_DOES_NOT_EXIST", .ErrOffset + 265, .Name, "The Required Date Dimension Tablle [%1] does not exist.")

            ' Offsets 266, 267, 268, 323 and 324 are all cube generation failures with different
            ' wording. Only 267 and 324 carry an error text, in %1.
            Call AppendError(.Errors, "CUBE_FAIL_EXPRESSION_PROBLEMS", .ErrOffset + 266, .Name, "An error occurred attempting to generate the cube. It is possible that the underlying data Container is problematic.")

            Call AppendError(.Errors, "CUBE_FAILED_DUE_TO_CONTAINER", .ErrOffset + 267, .Name, "The cube failed to generate due to a problem with the underlying container. On parsing the container the error was returned:- " & vbCrLf & vbCrLf & "%1")

            Call AppendError(.Errors, "CUBE_FAILED_DUE_NON_NUMERIC_SUM", .ErrOffset + 268, .Name, "The cube definition contains a summed measure [%1] for an expression that is not defined as a numeric data type.")

            ' The inserted description comes from modIxsaNixAdmin.GetSolutionOLAPTHEDesc() when this
            ' method runs, as does the one in CUBE_FILE_NOT_EXIST.
            Call AppendError(.Errors, "CUBEDEF_NOT_YET_RUN", .ErrOffset + 269, .Name, "The Connection for the Cube report has no cube file specified. This is most likely due to the Cube Definition having not yet been run. Please launch " & modIxsaNixAdmin.GetSolutionOLAPTHEDesc() & ", locate the Cube Definition and run it to create the cube file for the report.")

            Call AppendError(.Errors, "CUBE_FILE_NOT_EXIST", .ErrOffset + 270, .Name, "The Cube File [%1] that is required by the report does not exist. The file can be created by generating the Cube from within " & modIxsaNixAdmin.GetSolutionOLAPTHEDesc() & ".")

            ' Offsets 271 and 272 report a missing folder setting and a missing folder, in that
            ' order. Offsets 317 and 318 later repeat the same pair for a programs folder.
            Call AppendError(.Errors, "RALTAZA_SHARED_DATA_REG_NOT_EXISTS", .ErrOffset + 271, .Name, "The Raltaza Shared Data folder has not been specified. Please verify that Raltaza has been installed on this machine.")

            Call AppendError(.Errors, "RALTAZA_SHARED_DATA_FOLDER_NOT_EXISTS", .ErrOffset + 272, .Name, "The Raltaza Shared Data folder [%1] does not exist or is not accessable from this workstation.")

            ' %1 is the machine name, in brackets.
            Call AppendError(.Errors, "FREE_LICENSED_ASSIGNED", .ErrOffset + 273, .Name, "You cannot run Evdavia on this machine [%1] without obtaining a license as the free single license has already been assigned to another machine.")

            Call AppendError(.Errors, "CANNOT_DELETE_NON_LOCAL_LICENSE", .ErrOffset + 274, .Name, "You can only delete this license from the machine named [%1].")

            ' This entry and the next put the returned error in %1 after an empty line, at offsets
            ' 275 and 276.
            Call AppendError(.Errors, "ERROR_CONNECTING_TO_DB", .ErrOffset + 275, .Name, "An error occurred attempting to connect to the database. The error returned was:" & vbCrLf & vbCrLf & "%1")

            Call AppendError(.Errors, "ERROR_VERIFYING_SYS_DB_VER", .ErrOffset + 276, .Name, "An error occurred attempting to verify the system version from the database. The error returned was:" & vbCrLf & vbCrLf & "%1")

            Call AppendError(.Errors, "FOLDER_DOES_NOT_EXIST", .ErrOffset + 277, .Name, "The folder does not exist.")

            ' %1 is the file, without brackets, and %2 the error, in a paragraph of its own.
            Call AppendError(.Errors, "ERR_COPYING_FILE", .ErrOffset + 278, .Name, "Error copying file %1." & vbCrLf & vbCrLf & "%2")

            Call AppendError(.Errors, "NO_SAAS_LIC", .ErrOffset + 279, .Name, "Your Evdavia installation is not licensed to allow use of the SAAS components. Please contact your VAR to rectify this.")

            Call AppendError(.Errors, "FREE_LICENSED_REQUIRES_NEW_EXE", .ErrOffset + 280, .Name, "This software can no longer run in Free Mode without obtaining software Updates. Please contact your reseller to obtain an updated version.")

            ' %1 is the folder and %2 the error. Offsets 319 and 320 use the same layout for other
            ' folders.
            Call AppendError(.Errors, "UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_SHARED_FOLDER", .ErrOffset + 281, .Name, "An unexpected error occurred trying to check for the Raltaza Shared Data folder [%1]. The error was:" & vbCrLf & vbCrLf & "%2")

            ' A fixed message with no markers. The rule it states, exactly two columns, is not
            ' checked here.
            Call AppendError(.Errors, "SQL_ID_CODE_PAR_EXPECTS_2_FIELDS", .ErrOffset + 282, .Name, "The Lookup for the Expression has been defined as a SQL Statement Code and Description Pair however the SQL statement does not return 2 columns to be used. Please modify the SQL statement or define the lookup as a SQL Statement Define Lookup.")

            ' %1 names the components and %2 the error, which is placed last after an empty line.
            Call AppendError(.Errors, "OPEN_XML_RENDERING_COMPONENT_PROBLEM", .ErrOffset + 283, .Name, "There is a problem with the %1. It is most likely that the components are not installed. If they are not please install them and try again." & vbCrLf & vbCrLf & "The error returned was: " & vbCrLf & vbCrLf & "%2")

            Call AppendError(.Errors, "NO_SQL_SERVER_OR_PERVASIVE_CONNECTIONS_DEFINED_FOR_DATE_DIM_TOOL", .ErrOffset + 284, .Name, "There are no Connections defined for SQL Server or Pervasive. The Date Dimension tool requires a SQL Server or Pervasive connection.")

            Call AppendError(.Errors, "CONTAINERS_NOT_OWNED_BY_EXPORTER", .ErrOffset + 285, .Name, "The report you are trying to export with protection uses a container(s) that was not created by your company and therefore cannot be exported with protection options.")

            Call AppendError(.Errors, "REPORT_OF_ID_DOES_NOT_EXIST", .ErrOffset + 286, .Name, "The report of Id [%1] does not exists in the MetaData set.")

            Call AppendError(.Errors, "NO_AUTOCONNECT_CONNECTION_EXISTS", .ErrOffset + 287, .Name, "No connection with AutoConnect was found")
            ' The .NET Framework version 3.5 is written into this text as a literal.
            ' DOT_NET_VERSION_X_REQUIRED at offset 294 takes the version as %1 instead.
            Call AppendError(.Errors, "NO_DOTNETFRAMEWORK_THAT_SUPPORTS_XMLRENDERING", .ErrOffset + 288, .Name, "No Microsoft .NET Framework 3.5 or later was found on your computer" & vbCrLf & vbCrLf & "You need Microsoft .NET Framework 3.5 or later installed on your computer to use the XML Rendering option")

            ' The same layout as the other registration-object entries at offsets 158 and 210.
            ' Get_INTEGRATED_PRODUCT_NAME is called again, and %1 and %2 are the file and the
            ' error.
            Call AppendError(.Errors, "CANT_INSTANTIATE_FENTEVIK_REG_OBJECT", .ErrOffset + 289, .Name, _
            "An error occurred while trying to check whether " & Get_INTEGRATED_PRODUCT_NAME & " module is licensed. The file %1 is either not installed or not registered." & _
        vbCrLf & vbCrLf & "Please rectify the problem and then try again." & vbCrLf & vbCrLf & _
        "The error that occurred was :- " & vbCrLf & vbCrLf & "%2")

            ' %1 is the property name, in brackets.
            Call AppendError(.Errors, "MANDATORY_FIELD_NOT_SPECIFIED", .ErrOffset + 290, .Name, "A value for the required property [%1] has not been specified.")

            ' The compilation errors go in %1 after an empty line.
            Call AppendError(.Errors, "ETL_CONFIG_ERRORS", .ErrOffset + 291, .Name, "ETL Unit Compilation Error." & vbCrLf & vbCrLf & "%1")

            ' OLAP_MANAGER_PERMISSION_DENIED and ETL_MANAGER_PERMISSION_DENIED are fixed texts at
            ' offsets 292 and 293, with no markers.
            Call AppendError(.Errors, "OLAP_MANAGER_PERMISSION_DENIED", .ErrOffset + 292, .Name, "You do not have permission to access the OLAP Manager. Please contact your administrator to grant you permission to access it.")
            Call AppendError(.Errors, "ETL_MANAGER_PERMISSION_DENIED", .ErrOffset + 293, .Name, "You do not have permission to access the ETL Manager. Please contact your administrator to grant you permission to access it.")

            Call AppendError(.Errors, "DOT_NET_VERSION_X_REQUIRED", .ErrOffset + 294, .Name, "The Microsoft .NET Framework version %1 or greater is required on this machine to use this feature.")

            ' %1 is the parameter name, written without brackets.
            Call AppendError(.Errors, "MANDATORY_PARAM_NOT_SUPPLIED", .ErrOffset + 295, .Name, "The parameter %1 is mandatory and a value for it must be supplied.")

            ' %1 appears twice, both times as the maximum number of characters.
            Call AppendError(.Errors, "MAX_ALLOWED_CUBE_DEF_NAME_EXCEEDED", .ErrOffset + 296, .Name, "The name used for a Cube File Definition may not exceed %1 characters in lenght. Please specify a name of %1 characters or less.")

            ' %1 is the cache target and %2 the error after an empty line.
            Call AppendError(.Errors, "ERROR_CACHING_DATA", .ErrOffset + 297, .Name, "An error occurred attempting to cache data to %1. The error was : - " & vbCrLf & vbCrLf & "%2")

            Call AppendError(.Errors, "ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST", .ErrOffset + 298, .Name, "The Required Date Dimension Tablle [%1] does not exist.")

            ' The _COM and _SHELL variants at offsets 299 and 300 share %1 for the variable name.
            ' In the first, %2 is placed before ".Application"; in the second, %2 ends the text.
            Call AppendError(.Errors, "UNSUPPLIED_MANDATORY_SESSION_VARIABLE_COM", .ErrOffset + 299, .Name, "The Required System Variable %1 must be supplied through the SessionVariable property of the %2.Application object.")
            Call AppendError(.Errors, "UNSUPPLIED_MANDATORY_SESSION_VARIABLE_SHELL", .ErrOffset + 300, .Name, "The Required System Variable %1 must be supplied in the command line parameters to %2")

            ' The markers appear as %3, %1, %2 in the sentence.
            Call AppendError(.Errors, "RALTAZA_UNAUTHORISED_MODE", .ErrOffset + 301, .Name, "You are trying to run %3 %1, but your license is for [%2]. You require a Report Manager license in order to run this function. Please contact your administrator to obtain a correct license.")
            ' %1 appears twice, as a licence type, and %2 once, in brackets.
            Call AppendError(.Errors, "RALTAZA_ALL_LICENCES_ASSIGNED", .ErrOffset + 302, .Name, "All %1 licenses for [%2] are assigned to other users. Contact your system administrator, who can reassign a [%1] license to you.")
            Call AppendError(.Errors, "RALTAZA_ADMINTOOL_NOT_LICENSED", .ErrOffset + 303, .Name, "You require a license to use the Connector program with %1. Contact your business partner to purchase a license for Connector.")
            Call AppendError(.Errors, "RALTAZA_USER_BARRED", .ErrOffset + 304, .Name, "You have been barred for use by the Administrator.")
            ' This entry and the next two all use offset 305 and identical texts. With an
            ' ErrOffset of 5000 all three are 5305, so only the code string tells them apart.
            Call AppendError(.Errors, "RALTAZA_OLAP_NOT_LICENSED", .ErrOffset + 305, .Name, "You require a license to use the %1 program with %2. Contact your business partner to purchase a license for %1.")
            Call AppendError(.Errors, "RALTAZA_REPORTMANAGER_NOT_LICENSED", .ErrOffset + 305, .Name, "You require a license to use the %1 program with %2. Contact your business partner to purchase a license for %1.")
            Call AppendError(.Errors, "RALTAZA_REPORTVIEWER_NOT_LICENSED", .ErrOffset + 305, .Name, "You require a license to use the %1 program with %2. Contact your business partner to purchase a license for %1.")
            ' %1 is a folder, in brackets.
            Call AppendError(.Errors, "RALTAZA_A4WACTV_FILE_NOT_FOUND", .ErrOffset + 306, .Name, "a4wactv.exe not found in [%1]. This file is required for Sage Raltaza Intelligence licensing.")

            ' A fixed message with no markers, at offset 307.
            Call AppendError(.Errors, "UNION_REP_NO_DATA", .ErrOffset + 307, .Name, "No data returned Union Child report.")

            ' The four markers fill a two-line text: %1 is a licence type used twice, %2 a total,
            ' %3 the count already assigned and %4 a product name.
            Call AppendError(.Errors, "RALTAZA_LICM_UNABLE_TO_SET_USERLICENCE_NONE_AVAIL", .ErrOffset + 308, .Name, "Unable to set license type %1 for user as none are available." & vbCrLf & "This %4 installation has %2 %1 license(s) and %3 have been assigned to other users")

            ' The text calls modIxsaNixAdmin.GetSolutionAdminToolTHEDesc while it is built, a
            ' different helper from the one used at offsets 269 and 270. Like them, it becomes
            ' fixed text, and if it throws, every later entry is left unregistered.
            Call AppendError(.Errors, "CONTAINER_HAS_NO_EXPRESSIONS", .ErrOffset + 309, .Name, "The container has no expressions defined and therefore cannot be used. Please add expressions to the container in " & modIxsaNixAdmin.GetSolutionAdminToolTHEDesc() & ".")

            Call AppendError(.Errors, "RALTAZA_LICENCE_EXPIRED_CURRUSER_NOT_FREEMODE_USER", .ErrOffset + 310, .Name, "Your license to use Sage Raltaza Intelligence has expired. Contact your business partner for further assistance.")

            ' %1 is the product name and %2 the permitted workstation, in brackets.
            Call AppendError(.Errors, "RALTAZA_USER_WORKSTATION_MISMATCH", .ErrOffset + 311, .Name, "Your user login is only permitted to use %1 from workstation [%2].")

            Call AppendError(.Errors, "NO_TENAT_CACHE_RECORDS", .ErrOffset + 312, .Name, "There are no cached connection records to use for consolidation.")
            ' A fixed two-paragraph text with no markers, one of the longest in the method.
            Call AppendError(.Errors, "NO_DBS_SPECIFIED_FOR_TENANT_CONSOL_CONNECT", .ErrOffset + 313, .Name, "The report is connected to a connection that has the Consolidation option set on but the report does not have any database names specified in its Database Consolidation List property. Please select at least one database before using the report." & vbCrLf & vbCrLf & "Note that if the report is a Union Report then you must make sure that database names have been specified in the Database Consolidation List property of all Union Sub Reports used in the Union Report.")
            ' NONE_OF_CATALOG_EXIST_IN_TENANT and CATALOG_DOES_NOT_EXIST_IN_TENANT at offset 316
            ' differ in whether %1 holds a list of databases or a single one.
            Call AppendError(.Errors, "NONE_OF_CATALOG_EXIST_IN_TENANT", .ErrOffset + 314, .Name, "None of the specified databases specified [%1] for the consolidation exist in the connection cache. Please make sure you have accessed all the databases listed at least once before using it in a consolidation.")
            Call AppendError(.Errors, "CONSOLIDATION_NOT_AVAILABLE_WITHOUT_ADMIN_LIC", .ErrOffset + 315, .Name, "You require a Connect license to run database consolidations with Sage Raltaza. Contact your business partner to purchase a license for Connect.")
            Call AppendError(.Errors, "CATALOG_DOES_NOT_EXIST_IN_TENANT", .ErrOffset + 316, .Name, "The specified databases [%1] for the consolidation does not exist in the connection cache. Please make sure you have accessed it at least once before using it in a consolidation.")

            ' RALTAZA_PROGRAMS_REG_NOT_EXISTS and the next entry, offsets 317 and 318, repeat the
            ' pattern of offsets 271 and 272 for a second folder.
            Call AppendError(.Errors, "RALTAZA_PROGRAMS_REG_NOT_EXISTS", .ErrOffset + 317, .Name, "The Raltaza Programs folder has not been specified. Please verify that Raltaza has been installed on this machine.")

            Call AppendError(.Errors, "RALTAZA_PROGRAMS_FOLDER_NOT_EXISTS", .ErrOffset + 318, .Name, "The Raltaza Programs folder [%1] does not exist or is not accessable from this workstation.")

            Call AppendError(.Errors, "UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_PROGRAMS_FOLDER", .ErrOffset + 319, .Name, "An unexpected error occurred trying to check for the Raltaza Programs folder [%1]. The error was:" & vbCrLf & vbCrLf & "%2")

            Call AppendError(.Errors, "UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_BX_FOLDER", .ErrOffset + 320, .Name, "An unexpected error occurred trying to check for the Raltaza Intelligence folder [%1]. The error was:" & vbCrLf & vbCrLf & "%2")

            ' Offsets 321 and 322 are fixed texts with no markers.
            Call AppendError(.Errors, "RALTAZA_SIGNON_CANCELLED_OR_FAILED", .ErrOffset + 321, .Name, "The Sage Raltaza Signon was either cancelled or failed.")

            Call AppendError(.Errors, "RALTAZA_SECURITY_RESOURCE_NOT_AUTHORISED", .ErrOffset + 322, .Name, "You are not authorised to use this module. Please contact your administrator.")

            Call AppendError(.Errors, "CUBE_FAILED_NO_ERROR_AVAILABLE", .ErrOffset + 323, .Name, "The cube failed to generate with no error. On parsing the container no error occurred.")
            Call AppendError(.Errors, "CUBE_FAILED_BUT_NO_CONTAINER_ERROR", .ErrOffset + 324, .Name, "The cube failed to generate. No problems were found with the underlying container. The error that was returned while attempting to generate the cube was :- " & vbCrLf & vbCrLf & "%1")
            ' The opening sentence of this text states that data was returned, and the explanation
            ' after it describes rows that have no measure values.
            Call AppendError(.Errors, "NO_DATA_FOR_CUBE_MEASURES", .ErrOffset + 325, .Name, "The underlying Data Container for the Cube Definition returned data to populate the cube measures with. This can occur when the underlying Container for the Cube returns rows but with no data for the measures. This is usually a result of a left join that brings back no measure rows.")
            ' Offsets 326 and 327 report limits set by an administrator. Only 327 carries a value,
            ' the maximum dimension count, in %1.
            Call AppendError(.Errors, "FUNCTION_DISABLED_BY_CONFIG", .ErrOffset + 326, .Name, "This function has been disabled by your administrator.")
            Call AppendError(.Errors, "MAX_CONFIGURED_DIMENSION_COUNT_EXCEEDED", .ErrOffset + 327, .Name, "Your administrator has configured a maximum of %1 dimensions per cube.")

            ' Markers again appear out of order: %1 is the value, %3 the parameter and %2 a date
            ' format, which sits on its own line at the end. The format "dd mmm yyyy" is literal
            ' text; it is not a format string passed to any formatter here.
            Call AppendError(.Errors, "INVALID_INPUT_DATE", .ErrOffset + 328, .Name, _
                        "The value [%1] specified for the parameter [%3] is not a valid value for a date." & vbCrLf & vbCrLf & _
                        "Please enter a valid date value in the format:" & vbCrLf & "dd mmm yyyy" & vbCrLf & vbCrLf & _
                        "Or please enter in the format of your regional date settings:" & vbCrLf & "%2")
            ' %1 is the assembly file and %2 the place where it is specified, both in brackets.
            Call AppendError(.Errors, "MISSING_INTEGRATION_ASSEMBLY", .ErrOffset + 329, .Name, "The Integration assembly file [%1] specified in [%2] is missing.")
            ' %1 is the error and %2 the assembly, each on a line of its own.
            Call AppendError(.Errors, "INTEGRATION_ERROR", .ErrOffset + 330, .Name, "An error occurred while initialising Integration components. The error was: " & vbCrLf & vbCrLf & "%1" & vbCrLf & vbCrLf & "The integrator assembly is:-" & vbCrLf & "%2")

            ' Doubled quotes inside the literal store single quote characters around Loader and
            ' [Main]. The stored text ends with a space after the last quote.
            Call AppendError(.Errors, "INT_LOADER_INI_FILE_NOT_EXIST", .ErrOffset + 331, .Name, "The required file %1 is missing. Please make sure the INI file exists and specifies an integration DLL name in the setting ""Loader"" under the section ""[Main]"" ")
            Call AppendError(.Errors, "INT_LOADER_NOT_SPECIFIED_IN_INI", .ErrOffset + 332, .Name, "The file %1 is missing entires for the integration DLL in the setting ""Loader"" under the section ""[Main]"" ")
            ' The expected setting LoaderClass and the NameSpace.Class example are fixed wording.
            ' %1 is the INI file.
            Call AppendError(.Errors, "INT_LOADER_CLASS_NOT_SPECIFIED_IN_INI", .ErrOffset + 333, .Name, "The file %1 is missing entires for the integration Class name for the Class within the DLL that is used for the integration. The setting ""LoaderClass"" under the section ""[Main]"" should contain an entry for this in the form NameSpace.Class e.g. MyAccountSystem.BIIntegrator")
            ' %1 is the component, %2 the file and %3 the error after an empty line.
            Call AppendError(.Errors, "COULD_NOT_LOAD_CUSTOM_INTEGRATOR", .ErrOffset + 334, .Name, "Could not load the custom integration component %1 from the file %2 that is specified in LOAD.INI. The error that occurred was: - " & vbCrLf & vbCrLf & "%3")

            ' The assembly file name is fixed wording, and %1 is the error.
            Call AppendError(.Errors, "METABASE_UPDATE_LOAD_ERROR", .ErrOffset + 335, .Name, "An error occurred attempting to load Metabase Updates from assembly Evdavia.NET.Metabase.dll. The error that occurred was: - " & vbCrLf & vbCrLf & "%1")
            Call AppendError(.Errors, "NO_ODBC_DRIVERS_CONTAINING", .ErrOffset + 336, .Name, "No Drivers are installed that match the pattern [%1]")
            Call AppendError(.Errors, "COM_INTEROP_BRIDGE_LOAD_ERROR", .ErrOffset + 337, .Name, "COM Interop Bridge Component could not be loaded. The error returned was:- " & vbCrLf & vbCrLf & "%1")
            ' @LOGON_USER@ is literal text in this message and is not one of the %n markers.
            Call AppendError(.Errors, "LOGON_USER_NOT_SUPPLIED", .ErrOffset + 338, .Name, "@LOGON_USER@ not supplied")
            Call AppendError(.Errors, "RESOURCESTRINGS_LOAD_ERROR", .ErrOffset + 339, .Name, "An error occurred attempting to load Resource strings. The error that occurred was: - " & vbCrLf & vbCrLf & "%1")
            Call AppendError(.Errors, "LOGON_USER_MISSING", .ErrOffset + 340, .Name, "No application logon user name was supplied (-I command line parameter).")
            Call AppendError(.Errors, "INVALID_MB_VERSION", .ErrOffset + 341, .Name, "Invalid Metabase version.")
            ' The error text goes in %1 after an empty line.
            Call AppendError(.Errors, "SPLASH_LOAD_ERROR", .ErrOffset + 342, .Name, "A non-critical error occurred attempting to load the application splash screen. The error is shown below:-" & vbCrLf & vbCrLf & "%1")

            ' %1 is the component name, written without brackets.
            Call AppendError(.Errors, "COMPONENT_NOT_INSTALLED", .ErrOffset + 343, .Name, "The %1 Component is required by this report and is not installed on this workstation. Please install it before running this report.")

            ' %1 is the reported number of days left and %2 the length of the trial, both in round
            ' brackets.
            Call AppendError(.Errors, "TRIAL_DAYS_LEFT_GREATERTHAN_ACTUAL_TRIAL_PERIOD", .ErrOffset + 344, .Name, "The trial period has been invalidated. It is reporting that there are more days left (%1) in the trial period than the actual length of the trial period (%2).")
            Call AppendError(.Errors, "REQUEST_EXPECTS_PARAMETERS", .ErrOffset + 345, .Name, "The Request references a Report that expects parameters but none were logged with the Request entry.")
            ' LOGON_FAILED_FOR_USER and LOGON_FAILED_FOR_USER_WITH_AUTO_GET both take the user in
            ' %1. The second omits the password advice.
            Call AppendError(.Errors, "LOGON_FAILED_FOR_USER", .ErrOffset + 346, .Name, "Logon Failed for user [%1]. Please make sure the user exists in Security Manager, has been assigned to a Role and that the supplied password is correct.")
            Call AppendError(.Errors, "LOGON_FAILED_FOR_USER_WITH_AUTO_GET", .ErrOffset + 347, .Name, "Logon Failed for user [%1]. Please make sure the user exists and has been assigned to a Role.")
            ' %1 holds one or more field names, in brackets.
            Call AppendError(.Errors, "MISSING_CONTAINER_FIELDS_IN_REPORT", .ErrOffset + 348, .Name, "The specified Display field(s) [%1] do not exist in the Data Container.")
            Call AppendError(.Errors, "INTEG_BRIDGE_REQUESTED_ABORT_OP", .ErrOffset + 349, .Name, "")
            Call AppendError(.Errors, "NOT_LICENSED_FOR_MODULE", .ErrOffset + 350, .Name, "You are not licensed to use this module.")
            ' %1 is a licence type.
            Call AppendError(.Errors, "BICORE_ALL_LICENCES_ASSIGNED", .ErrOffset + 351, .Name, "All %1 licenses are assigned to other users. Contact your system administrator.")
            Call AppendError(.Errors, "UNIVERSAL_QUERY_ENGINE_USER_CANCELLED", .ErrOffset + 352, .Name, "Universal Query Engine operation cancelled.")
            ' This entry has five markers, the most in the method. %1 is the table, %2 the error,
            ' and %3, %4 and %5 the server, database and login, each in its own paragraph. The
            ' _NOT_USING_CACHE variant at offset 354 keeps only %1 and %2.
            Call AppendError(.Errors, "PROBLEM_ACCESSING_LICENSING_TABLE", .ErrOffset + 353, .Name, "Problem accessing the table %1. Please make sure you have sufficient permissions to access this table. The error was: " & vbCrLf & vbCrLf & "%2" & vbCrLf & vbCrLf & _
                "Server: %3" & vbCrLf & vbCrLf & "Database: %4" & vbCrLf & vbCrLf & "Login: %5")
            Call AppendError(.Errors, "PROBLEM_ACCESSING_LICENSING_TABLE_NOT_USING_CACHE", .ErrOffset + 354, .Name, "Problem accessing the table %1. Please make sure you have sufficient permissions to access this table. The error was: " & vbCrLf & vbCrLf & "%2")
            Call AppendError(.Errors, "TEMPLATES_FOLDER_ALREADY_EXISTS", .ErrOffset + 355, .Name, "A Templates folder already exists in this folder and cannot be overwritten." & vbCrLf & vbCrLf & "%1")
            ' This text has the same marker order as DECRYPT_FAIL at offset 26: %2, then %1, then
            ' %3. The last sentence differs.
            Call AppendError(.Errors, "DECRYPT_FAIL_BICORE", .ErrOffset + 356, .Name, "The %2 Check failed. It is possible that %1 has not been correctly %3 or this workstation is still using an old license (Dongle) file. Please contact Customer Support.")
            Call AppendError(.Errors, "REQUEST_SERVER_NOT_LICENSED", .ErrOffset + 357, .Name, "The Request Server module is not licensed. A request server license is required to run reports with the Web Components.")
            ' %1 is the workbook's sheet count and %2 the sheet number a sub-report asks for.
            Call AppendError(.Errors, "LINKING_REPORT_TO_BOOK_WITH_LESS_SHEETS", .ErrOffset + 358, .Name, "The report union you are attempting to link this workbook to has %1 Worksheets while one of the sub-reports has sheet %2 specified for output. Please make sure the Workbook has the correct number of worksheets to match that specified by the sub-reports.")
            Call AppendError(.Errors, "OLD_VERSION_OF_JOIN_TOOL_INSTALLED", .ErrOffset + 359, .Name, "An old incompatable version of GALVALIO.DLL is installed.")
            Call AppendError(.Errors, "BLANK_JOIN_CONTAINER_SOURCE", .ErrOffset + 360, .Name, "No SQL Join has been defined for this container. Please correct this before adding expressions.")

            ' %1 is the feature name, in brackets.
            Call AppendError(.Errors, "TRIAL_FEATURE_EXPIRED", .ErrOffset + 361, .Name, "The feature [%1] trial period has expired. Please contact your product Business Partner.")

            Call AppendError(.Errors, "OBVOLOR_6_8_360_REQUIRED", .ErrOffset + 362, .Name, "Version 6.8.0.360 of OBVOLOR.DLL is required to use special Export Features for Report Typing and Versioning.")

            ' %1 is the connection ID, in brackets.
            Call AppendError(.Errors, "INVALID_CONNECTION_ID", .ErrOffset + 363, .Name, "The connection of ID [%1] specified for the report's container does not exist.")

            Call AppendError(.Errors, "REPORT_DOES_NOT_EXIST", .ErrOffset + 364, .Name, "The Report of ID [%1] does not exist. It may have been deleted.")

            ' The numeric comments at the end of this entry and the next four repeat the literal
            ' offset. Only the literal passed to AppendError decides the number.
            Call AppendError(.Errors, "INTEGRATION_KEY_NOT_ALLOWED_TO_OVERRIDE_LICENSING", .ErrOffset + 365, .Name, "You are not authorised to and your OEM Integration Key does not allow you to override default Licensing and Registration (Serialization) mechanisms. Please do not attempt to override these mechanisms within your Integration Bridging Component.") '365

            Call AppendError(.Errors, "PASTEL_GENIE_NOT_INSTALLED", .ErrOffset + 366, .Name, "The Pastel Excel Genie Component is required by this report and is not installed on this workstation. Please install the Pastel Excel Genie from the Products option on your Pastel DVD.") '366

            ' This entry and the next, offsets 367 and 368, take the isolation level in %1. They
            ' separate a level that is not known from one that the driver does not support.
            Call AppendError(.Errors, "REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED_BY_EVDAVIA", .ErrOffset + 367, .Name, "The requested isolation level (%1) is not known.") '367

            Call AppendError(.Errors, "REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED", .ErrOffset + 368, .Name, "The requested isolation level (%1) is not supported by this driver or provider.") '368

            ' %1 is a licence name used twice and %2 a product name. Offset 315 has a similar
            ' message with fixed names instead of markers.
            Call AppendError(.Errors, "BICORE_CONSOLIDATION_NOT_AVAILABLE_WITHOUT_ADMIN_LIC", .ErrOffset + 369, .Name, "You require a %1 license to run database consolidations with %2. Contact your business partner to purchase a license for %1.") '369

            ' %1 is the value and %2 the parameter, both in brackets.
            Call AppendError(.Errors, "PARAM_VALUE_NOT_IN_LOOKUP_LIST", .ErrOffset + 370, .Name, "The value [%1] specified for the parameter [%2] does not exist in the list of Lookup Values. Please specify a valid value.")

            ' Offset 371 is the highest literal offset in the method.
            Call AppendError(.Errors, "BRIDGE_COMPONENT_LOAD_ERROR", .ErrOffset + 371, .Name, "Configuration Bridge Component threw an error or could not be loaded. The error returned was:- " & vbCrLf & vbCrLf & "%1")

            ' The last call reuses offset 160, already given to PASTEL_EVAL_LICENSE_EXPIRED. With
            ' an ErrOffset of 5000 both are 5160. The text matches that entry apart from the final
            ' sentence, and Get_INTEGRATED_PRODUCT_NAME is called twice while it is built.
            Call AppendError(.Errors, "INTEGRATED_EVAL_LICENSE_EXPIRED", .ErrOffset + 160, .Name, "The evaluation period for the " & Get_INTEGRATED_PRODUCT_NAME & " module has expired." & _
             vbCrLf & vbCrLf & _
             "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your reseller.")
        End With
    End Sub

End Class
