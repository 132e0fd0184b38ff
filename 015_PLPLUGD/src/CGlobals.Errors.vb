' Fills one module's error catalogue. BuildErrorsCollection, part of the partial class CGlobals,
' makes one AppendError call per error condition. Each call passes oModule's Errors collection, a
' symbolic key, a number formed as oModule.ErrOffset plus a fixed step, oModule's Name as the
' source, a message template and two empty strings. Templates carry positional markers such as %1
' and %2 for values supplied when an error is raised. Some templates are built when the routine
' runs, from product-name functions, VB6.Format (from this Compatibility import) and
' My.Application.Info. Everything is written into oModule, so oModule and its ErrOffset must be
' ready before the call, and lookups by key or number depend on this routine having run first.
Imports Microsoft.VisualBasic.Compatibility

Partial Class CGlobals


    ''' <summary>
    ''' Takes no arguments and returns nothing; its whole effect is the sequence of AppendError
    ''' calls below, all aimed at oModule.Errors. It does not check whether an entry already exists,
    ''' so a second call repeats every call with the same keys and numbers, and the outcome then
    ''' depends on AppendError and the collection. Entries are appended in source order. That order
    ''' is not strictly ascending by number, because some steps repeat and one entry uses a named
    ''' constant instead of a literal step.
    ''' </summary>
    Public Sub BuildErrorsCollection()

        ' Every .Errors, .ErrOffset and .Name inside the block reads from the one oModule
        ' reference captured when the block is entered. If oModule is Nothing, the first member
        ' access throws NullReferenceException and nothing is appended. ErrOffset is read again on
        ' each call, so it must not change while the routine runs, or the numbers would no longer
        ' form one consistent block.
        With oModule
            ' Every entry has the same shape: collection, key, number, source name, message, then
            ' two empty strings, and every call in this routine passes empty strings for those
            ' last two arguments. The number is ErrOffset plus the step written after it, so the
            ' whole block moves with the offset. With an offset of 5000, for example, this entry
            ' would be 5001 and the next one 5002. The key gives each entry a textual identity
            ' that is separate from its number.
            Call AppendError(.Errors, "CANT_HOOK_XL", .ErrOffset + 1, .Name, "A windows handle to Excel could not be obtained.", "", "")
            Call AppendError(.Errors, "CANT_HOOK_XL_DESK", .ErrOffset + 2, .Name, "A windows handle to the Excel Desktop could not be obtained.", "", "")
            ' This template expects four values, and the markers do not have to appear in numeric
            ' order: %1 and %3 come first and %2 comes later. %4 is joined directly to the closing
            ' sentence with no space or break. A caller that wants it to stand as its own sentence
            ' must therefore end that value with a space or line break; if %4 is replaced by an
            ' empty string, the closing request follows the blank line directly. Each vbCrLf pair
            ' puts a blank line between the parts.
            Call AppendError(.Errors, "INVALID_INPUT", .ErrOffset + 3, .Name, "The value [%1] specified for the parameter [%3] is not a valid value for the type of data that this field represents." & vbCrLf & vbCrLf & "The field is defined as a [%2]. " & vbCrLf & vbCrLf & "%4Please enter a valid value.", "", "")
            ' Takes two values: the required folder as %1 and the template the user chose as %2.
            ' Both markers sit inside square brackets, so an empty value appears as a bare pair of
            ' brackets in the text.
            Call AppendError(.Errors, "NOT_TEMPLATE_PATH", .ErrOffset + 4, .Name, "Report templates can only be used if they are in the folder [%1]. To use the specified template ([%2]) move or copy it to this folder and then re-specify it.", "", "")
            ' %1 opens the message and stands for a row count. A value of 3, for example, reads "3
            ' rows were updated where only a single row update was expected". The text says the
            ' update was rolled back, but this routine only stores the wording; the rollback has
            ' to happen wherever the error is raised.
            Call AppendError(.Errors, "TOO_MANY_ROWS_UPDATED", .ErrOffset + 5, .Name, "%1 rows were updated where only a single row update was expected. The update has been rolled back.", "", "")
            ' %1 and %2 each appear twice, so one value per marker fills both places if markers
            ' are replaced by position. The letter s follows %2 inside the brackets, which
            ' pluralises the child type by adding s: passing Field for %2 produces [Fields]. A
            ' child type whose plural is not formed with s will read awkwardly.
            Call AppendError(.Errors, "DEL_CHILDREN_FIRST", .ErrOffset + 6, .Name, "You cannot delete a [%1] if it contains [%2s]. If you wish to delete this [%1] then delete all its [%2s] first.", "", "")
            Call AppendError(.Errors, "MISSING_TEMPLATE", .ErrOffset + 7, .Name, "The output template file [%1] for this report is missing." & vbCrLf & vbCrLf & "Either locate the file and respecify it for this report or clear the output template property for this report before running it.", "", "")
            ' This entry and the next one each take the report name as %1. Together they cover the
            ' two requirements the text states for a report: a source data container and at least
            ' one display field. Each condition has its own number (ErrOffset + 8 and + 9), so
            ' callers can report either one separately.
            Call AppendError(.Errors, "NO_SOURCE_CONTAINER", .ErrOffset + 8, .Name, "No Source Data Container is assigned to the report [%1]. A source Data Container and at least one display field are required for a report. Please assign a Source Data Container to the Report.", "", "")
            Call AppendError(.Errors, "NO_DISPLAY_FIELDS", .ErrOffset + 9, .Name, "No Display Fields (Report Columns) are assigned to the report [%1]. Please assign at least one Display Field.", "", "")
            ' Generic not-found text: %1 names the kind of object and %2 its ID. For example,
            ' Report and 42 read "The [Report] of ID [42] does not exist."
            Call AppendError(.Errors, "OBJECTID_NOT_EXIST", .ErrOffset + 10, .Name, "The [%1] of ID [%2] does not exist.", "", "")
            Call AppendError(.Errors, "FILE_NOT_EXIST", .ErrOffset + 11, .Name, "The file [%1] does not exist. It may have been moved or deleted.", "", "")
            Call AppendError(.Errors, "NO_INSTANCES", .ErrOffset + 12, .Name, "There is no instance history to display for the report [%1].", "", "")
            ' The field goes in %1 and the report in %2, the reverse of several neighbouring
            ' entries where %1 is the report. Callers have to pass the values in this entry's own
            ' order.
            Call AppendError(.Errors, "UNKNOWN_AGGREGATOR", .ErrOffset + 13, .Name, "An unknown Aggregate Function has been specified for the field [%1] in the report [%2]. Remove the aggregator or respecify it to fix the report.", "", "")
            ' Unlike its neighbours, this entry's number is ErrOffset plus the constant
            ' MOD_ID_PL_GENERIC, not a literal step. Its position among the other numbers
            ' therefore depends on that constant, and changing the constant moves this error's
            ' number without moving any other. The message ends with %1 in brackets, which holds
            ' the error text passed on from the host application.
            Call AppendError(.Errors, "WRITE_PARAM_SHEET", .ErrOffset + MOD_ID_PL_GENERIC, .Name, "Evdavia could not create the parameters on the Second Sheet of the Workbook. Mostl likely this is due to a template assigned to the Report that has no Second Worksheet, has an Invalid Second WorkSheet that cannot be written to or that has objects on the Second Worksheet that can not be overwritten. The error that Excel generated was : - [%1]", "", "")
            Call AppendError(.Errors, "NO_SHEET_FOR_PARAMS", .ErrOffset + 15, .Name, "The WorkBook [%1] selected to Create the Template from does not have a Second Sheet which is mandatory for a report with a Parameter Sheet Requested. Either change the report option to not include a Parameter Sheet or add a Second Sheet to the WorkBook [%1].", "", "")
            ' %1 is the configured maximum and %2 the count already running. With a limit of 3 and
            ' three reports active, both values are 3 and the text tells the user to wait or
            ' cancel one. This routine holds no counter; the comparison belongs to the caller.
            Call AppendError(.Errors, "MAX_RUN_EXCEED", .ErrOffset + 16, .Name, "Evdavia has been configured to run a maximum of [%1] concurrent reports. There are already [%2] reports running. Either wait for one to complete or cancel one before attempting to run the report.", "", "")
            Call AppendError(.Errors, "HIDE_BUT_ONLY_1_SHEET", .ErrOffset + 17, .Name, "The running Report [%1] has the option set to Hide the Source Data Sheet, however the Output Workbook only has one sheet. Either add more sheets to the template if one is assigned or disable the option on the report before running it.", "", "")
            Call AppendError(.Errors, "DLL_NOT_REGISTERED", .ErrOffset + 18, .Name, "[%1] is not registered on this workstation. Please register the component before running Evdavia. It might be that the Client Installation has not been run on this machine.", "", "")
            ' Three paragraphs separated by blank lines, made by doubled vbCrLf. All three markers
            ' sit in the last paragraph, so the first two read the same whatever values are
            ' supplied. The text is worded as a yes/no question.
            Call AppendError(.Errors, "DONGLE_EXPIRED", .ErrOffset + 19, .Name, "The Evdavia Enabling Dongle on this Workstation has expired and Evdavia will not function until a new one is installed." & vbCrLf & vbCrLf & "Would you like to launch the Update Tool so that you can install the existing Dongle file (and any other updates) from your update area now?" & vbCrLf & vbCrLf & "Note that if Evdavia has not yet been %1 then you will first need to %2 before performing the update. In this case press No and follow the instructions on %3 in the Evdavia Help File.", "", "")
            Call AppendError(.Errors, "DONGLE_HACK_ALERT", .ErrOffset + 20, .Name, "The Evdavia Dongle File is invalid. A Hack Alert has been raised. If this continues Evdavia will destroy itself permanently.", "", "")
            Call AppendError(.Errors, "INVALID_SERIAL_HASH", .ErrOffset + 21, .Name, "The serial number does not check out correctly. Please contact your dealer to rectify the problem.", "", "")
            ' %1 appears six times and %3 three times, so one value each fills every occurrence if
            ' markers are replaced by position. With %1 = X, %2 = registered and %3 = register,
            ' the opening reads "X has not been registered. Please ask your X Administrator to
            ' register X for use."
            Call AppendError(.Errors, "NOT_SERIALISED", .ErrOffset + 22, .Name, "%1 has not been %2. Please ask your %1 Administrator to %3 %1 for use. If you are the %1 Administrator then you may attempt to %3 %1. " & vbCrLf & vbCrLf & "Would you like to attempt to %3 %1 now?", "", "")
            Call AppendError(.Errors, "NO_SERIAL", .ErrOffset + 23, .Name, "There is no Serial Number assigned to the company [%1] please assign one before performing serialization.", "", "")
            Call AppendError(.Errors, "ERR_NO_COMPANY", .ErrOffset + 24, .Name, "A company must be created before Serialization can be performed. The request has been aborted.", "", "")
            Call AppendError(.Errors, "ZERO_LIC", .ErrOffset + 25, .Name, "The license check returned a zero license count. Please ask an Administrator to serialize Evdavia.", "", "")
            ' Markers appear in the order %2, %1, %3, and %3 also follows the literal "re-", so
            ' the value supplied for %3 has to read correctly both alone and after that prefix.
            ' The text offers a yes answer to start an update.
            Call AppendError(.Errors, "DECRYPT_FAIL", .ErrOffset + 26, .Name, "The %2 Check failed. It is possible that %1 has not been correctly %3 or that it has been but this workstation is still using an old license (Dongle) file. To update your license file you can run the Update Client Libraries function. To do this now press yes. If Evdavia needs to be re-%3 please ask your Administrator to perform this function.", "", "")
            Call AppendError(.Errors, "INVALID_LIC_COUNT", .ErrOffset + 27, .Name, "The &2 Check failed due to an invalid license count. It is possible that %1 has not been correctly %3. Please ask your Administrator to rectify the problem.", "", "")
            ' Two values: the workstation name in %1 and the licensed workstation count in %2, for
            ' example a count of 5 when a sixth machine tries to license.
            Call AppendError(.Errors, "LICENCE_OVERFLOW", .ErrOffset + 28, .Name, "An attempt to licence the Workstation [%1] resulted in a license overflow. Evdavia has been licensed for [%2] workstations. Please contact your Administrator to rectify the problem.", "", "")
            Call AppendError(.Errors, "LICENCES_USED", .ErrOffset + 29, .Name, "All the Evdavia Workstation licenses are currently assigned to other workstations. Either ask your administrator to obtain more licenses or to un-license an existing workstation.", "", "")
            ' %1 is the number of workstations claiming a license and %2 the number available. The
            ' condition the text describes is %1 greater than %2, for example 6 against 5. The
            ' comparison itself is not made here.
            Call AppendError(.Errors, "TOO_MANY_WS_LICENCES", .ErrOffset + 30, .Name, "There are [%1] workstations currently claiming to be licensed but there are only [%2] available licenses. Please ask your Administrator to rectify the problem.", "", "")
            Call AppendError(.Errors, "WS_BARRED", .ErrOffset + 31, .Name, "The workstation [%1] has been barred for use by the Evdavia Administrator.", "", "")
            ' vbCrLf is placed before the bracketed %1, so the server's error text starts on its
            ' own line after the introductory sentence.
            Call AppendError(.Errors, "HTTP_SERVER_ERROR", .ErrOffset + 32, .Name, "The Update server returned an error. It may be that the server is experiencing problems. Either try again later or contact support. The error was: - " & vbCrLf & " [%1].", "", "")
            ' The whole template is %1, so the supplied value becomes the entire message. Its
            ' number, ErrOffset + 32, is the same as the entry above, so only the key separates
            ' the two, and code that identifies errors by number alone cannot tell them apart.
            Call AppendError(.Errors, "HTTP_CLIENT_ERROR", .ErrOffset + 32, .Name, "%1", "", "")
            Call AppendError(.Errors, "UNREACHABLE_SERVER", .ErrOffset + 33, .Name, "The Update server [%1] is unreachable. Make sure that you re connected to the internet.", "", "")
            Call AppendError(.Errors, "UPD_SERVER_AUTH_FAIL", .ErrOffset + 34, .Name, "Authentication with the update server failed. Please check that the password supplied is correct.", "", "")
            Call AppendError(.Errors, "REGISTRATION_FAILED", .ErrOffset + 35, .Name, "Registration of the file [%1] failed. Please rectify the problem before continuing to use Evdavia.", "", "")
            Call AppendError(.Errors, "CANT_DELETE", .ErrOffset + 36, .Name, "An error occurred while attempting to delete the file [%1]. The native error was [%2].", "", "")
            ' Three values in the order source file, destination file, native error. The delete
            ' entry above takes only the file and the native error, as %1 and %2.
            Call AppendError(.Errors, "CANT_COPY", .ErrOffset + 37, .Name, "An error occurred while attempting to copy the file [%1] to [%2]. The native error was [%3].", "", "")
            Call AppendError(.Errors, "INVALID_PRODUCT_SERIAL", .ErrOffset + 38, .Name, "The server reported that the serial number [%1] for the company [%2] is invalid. Please correct the problem before performing %3.", "", "")
            Call AppendError(.Errors, "NO_DONGLE_INSTALLED", .ErrOffset + 39, .Name, "There is no Evdavia Enabling Dongle on this Workstation. This file is required to run Evdavia. Would you like to launch the Update Tool so that you can get a new Dongle file (and any other updates) from your update area now?", "", "")
            Call AppendError(.Errors, "DEALER_AUTHENTICATION_CANCELLED", .ErrOffset + 40, .Name, "Logon Cancelled.", "", "")
            Call AppendError(.Errors, "DEALER_AUTHENTICATION_FAILED", .ErrOffset + 41, .Name, "Dealer Logon Failed.", "", "")
            Call AppendError(.Errors, "REGSVR32_MISSING", .ErrOffset + 42, .Name, "The file [%1] is missing and is neccessary to perform the selected function. Please ask your Administrator to rectify the problem and then try again.", "", "")
            Call AppendError(.Errors, "CANCELLED_PICKLIST", .ErrOffset + 43, .Name, "Operation Cancelled.", "", "")
            Call AppendError(.Errors, "LIC_DELETE_ABORTED", .ErrOffset + 44, .Name, "Delete Operation Cancelled.", "", "")
            Call AppendError(.Errors, "NO_LOGGED_IN_WS", .ErrOffset + 45, .Name, "There appears to be a problem with the serialization information. Please close the License Manager and try run it again.", "", "")
            ' The line break before %1 puts the supplied syntax description on a line of its own
            ' below the introductory text, which suits a multi-line value.
            Call AppendError(.Errors, "INVALID_PICKLIST_OR_PROMPT", .ErrOffset + 46, .Name, "The PICKLIST or PROMPT item that has been set for the Connection is invalid. Please check that the syntax is correct. The syntax follows: - " & vbCrLf & "%1", "", "")
            Call AppendError(.Errors, "DELETED_EXPR_REFERENCED", .ErrOffset + 47, .Name, "A Report Field [%1] refers to an Expression that has been deleted. The report is unusable in this state. Please remove invalid fields to repair the report.", "", "")
            Call AppendError(.Errors, "ERROR_RUNNING_MACRO", .ErrOffset + 48, .Name, "An error occurred while attempting to run the macro [%1]. The error was [%2]. You may allow the report to continue running but it may be incomplete or incorrect due to the macro failing. ", "", "")
            Call AppendError(.Errors, "ERROR_GENERATING_OUTPUT", .ErrOffset + 49, .Name, "An error occurred while attempting to save the output to [%1]. The error was [%2]. ", "", "")
            ' This entry covers a zero-length download. The next size-related entry,
            ' WRONG_SIZE_FILE_DOWNLOADED, covers a length that differs from the expected one. They
            ' carry different numbers (ErrOffset + 50 and + 55), so a caller can report the two
            ' cases separately.
            Call AppendError(.Errors, "EMPTY_FILE_DOWNLOADED", .ErrOffset + 50, .Name, "The download file [%1] is empty and the download has been aborted. Please check that your internet connection is functioning correctly.", "", "")
            ' No markers: the text, including its sample call in parentheses, is fixed, so the
            ' message looks the same whatever values accompany the error.
            Call AppendError(.Errors, "INVALID_EXTENDER_CALL", .ErrOffset + 51, .Name, "Attempted to execute an invalid extender call. Extenders must be specified in the format DLLNAME.OBJECT.METHODNAME(Param1,Param2) (e.g. PLPLUGA.A.TestMe(Hello)", "", "")
            Call AppendError(.Errors, "CALLEE_UNAUTHORISED", .ErrOffset + 52, .Name, "The called Add-In [%1] failed to authenticate correctly with Evdavia and hence will not be run. Make sure that the Add-In is from a trusted source and can be used with Evdavia.", "", "")
            Call AppendError(.Errors, "EXPRESSION_IN_USE", .ErrOffset + 53, .Name, "The expression you are trying to delete is being used by one or more reports. Please remove it from the reports before trying to delete it.", "", "")
            Call AppendError(.Errors, "CONTAINER_IN_USE", .ErrOffset + 54, .Name, "The container you are trying to delete is being used by one or more reports. Please delete these reports before trying to delete this container: - " & vbCrLf & "%1", "", "")
            ' %2 is the byte count actually received and %3 the expected count. For example, 1000
            ' received against 1200 expected reads "(The file download was 1000 bytes but was
            ' expected to be 1200 bytes)".
            Call AppendError(.Errors, "WRONG_SIZE_FILE_DOWNLOADED", .ErrOffset + 55, .Name, "The download file [%1] is not the expected size. The the download has been aborted. Please check that your internet connection is functioning correctly. (The file download was %2 bytes but was expected to be %3 bytes).", "", "")
            Call AppendError(.Errors, "PROXY_AUTHENTICATION_CANCELLED", .ErrOffset + 56, .Name, "Proxy Logon Cancelled.", "", "")
            Call AppendError(.Errors, "INVALID_TEL_PIN", .ErrOffset + 57, .Name, "Invalid Pin Number [%1]. Please check that the information you have entered including your License count is correct before trying again.", "", "")
            ' %1 is the attempt limit as stated to the user; this routine does not store or
            ' enforce that limit.
            Call AppendError(.Errors, "SERIAL_ATTEMPT_EXCEED", .ErrOffset + 58, .Name, "You have attempted to serialize more than %1 times. Please shutdown and restart Evdavia before attempting to re-serialize. A software intrusion exception has been raised. Please note that continued failed attempts to serialize may result in Evdavia Software being disabled.", "", "")
            Call AppendError(.Errors, "EVDAVIA_LIBRARY_NOT_REGISTERED", .ErrOffset + 59, .Name, "The Evdavia Library [%1] is not installed or registered or an out of date version is installed. Please install this component before trying to perform the selected function.", "", "")
            Call AppendError(.Errors, "DEMO_VER_NO_SERIALISE", .ErrOffset + 60, .Name, "You have chosen to use Evdavia in Demonstration mode. You do not need to serialize Evdavia in this mode.", "", "")
            Call AppendError(.Errors, "ERROR_NAMING_RANGES", .ErrOffset + 61, .Name, "An error occurred while attempting to apply named ranges to the Raw Data Sheet. The error was [%1]. The report will continue to run but it may be incorrect.", "", "")
            Call AppendError(.Errors, "USER_CANCELLED_IN_COPY", .ErrOffset + 62, .Name, "User cancelled paste.", "", "")
            Call AppendError(.Errors, "USER_CANCELLED_OPTION_SELECT", .ErrOffset + 63, .Name, "User cancelled selection.", "", "")
            Call AppendError(.Errors, "ITEM_IS_GONE", .ErrOffset + 64, .Name, "Cannot locate the object, it may have been deleted.", "", "")
            Call AppendError(.Errors, "MISSING_EXPRESSION", .ErrOffset + 65, .Name, "The Container Expression of ID %1 which the report Column to Column Filter is referring to is missing. Please remove it from the report and try again.", "", "")
            ' The template is %1 followed by a literal full stop, so a supplied value that already
            ' ends in a period will show two of them.
            Call AppendError(.Errors, "HTTP_SERVER_MSG", .ErrOffset + 66, .Name, "%1.", "", "")
            Call AppendError(.Errors, "ERROR_REFRESHING_ADDINS", .ErrOffset + 67, .Name, "An error occurred trying to refresh Excel's links to its intalled Add-Ins. The error was [%1]. The report will continue to run but it may be incorrect.", "", "")
            Call AppendError(.Errors, "ERROR_SETTING_FORMULA", .ErrOffset + 68, .Name, "An error occurred with setting the formula for the Excel data column [%1] in your report. Please check that the formula is set correctly for this column. The error returned by Excel was [%2]. The report will continue to run but it may be incorrect.", "", "")
            Call AppendError(.Errors, "CANCELLED_CLIENT_SEARCH", .ErrOffset + 69, .Name, "Cancelled Search.", "", "")
            Call AppendError(.Errors, "USER_ABORTED", .ErrOffset + 70, .Name, "The operation [%1] was aborted by request.", "", "")
            Call AppendError(.Errors, "METABASE_UPDATE_ERROR", .ErrOffset + 71, .Name, "An error occurred while applying the Metabase Update [%1]. The error was [%2].", "", "")
            Call AppendError(.Errors, "DELETEION_RQ_CREATED_ABORT_DELETE", .ErrOffset + 72, .Name, "The deletion request has been logged.", "", "")
            ' Shares ErrOffset + 72 with the entry above. One reports that a deletion request was
            ' logged and the other that deletion completed, and only the key distinguishes them.
            Call AppendError(.Errors, "DELETEION_COMPLETE", .ErrOffset + 72, .Name, "Delete request successful.", "", "")
            ' Three values: the count passed in %1, the function name in %2 and the allowed limit
            ' in %3. For example, 12 passed against a limit of 10. The next entry uses the same
            ' layout for macros.
            Call AppendError(.Errors, "TO_MANY_ADDIN_PARAMS", .ErrOffset + 73, .Name, "There were %1 parameters passed in to the Add-In functions [%2]. There is a limit of %3 parameters allowed.", "", "")
            Call AppendError(.Errors, "TO_MANY_MACRO_PARAMS", .ErrOffset + 74, .Name, "There were %1 parameters passed in to the Macro [%2]. There is a limit of %3 parameters allowed.", "", "")
            Call AppendError(.Errors, "PLLIB_NOT_REGISTERED", .ErrOffset + 75, .Name, "The core Evdavia Library PLLIB.DLL is not registered on this workstation. It might be that the Client Installation has not been run on this machine. If it has been run then you may allow Evdavia to attempt to register the library now. If this does not work then you will have to register the component manually. Once this has been done then re-run Evdavia. Would you like Evdavia to attempt the library registration now?", "", "")
            Call AppendError(.Errors, "SAMPLE_NOT_NUMERIC", .ErrOffset + 76, .Name, "You nust specify a numeric sample set size.", "", "")
            ' Shares ErrOffset + 76 with the non-numeric sample entry above, so the two
            ' sample-size conditions are told apart only by key. The 0 to 10000 range is stated in
            ' the text alone; nothing here checks it.
            Call AppendError(.Errors, "SAMPLE_OUT_OF_RANGE", .ErrOffset + 76, .Name, "You nust specify a numeric sample set size between 0 and 10000.", "", "")
            Call AppendError(.Errors, "LOGON_FAILED", .ErrOffset + 77, .Name, "Logon Failed.", "", "")
            Call AppendError(.Errors, "UNAUTHORISED_MODE", .ErrOffset + 78, .Name, "You are trying to run Evdavia in the Mode [%1]. This workstation [%2] however has only been authorised to run in Mode [%3]. Please contact your Administrator to rectify the problem.", "", "")
            Call AppendError(.Errors, "LOG_DIR_MISSING", .ErrOffset + 79, .Name, "The log file directory [%1] does not exist or cannot be accessed.", "", "")
            Call AppendError(.Errors, "INVALID_BILLING_ACTIVATION_DATE", .ErrOffset + 80, .Name, "The Billing Activation Date must be the first of the month and should be set to the first date of the month that follows installation. e.g. If installation and sign off occurred on the 3-Apr-2003 then the Billing Activation Date should be set to 1-May-2003. Please change this and try again.", "", "")
            ' %1 is the display-field count, %2 the report name and %3 how many to remove. Since
            ' the text allows one field, a report with 3 fields would be reported with %1 = 3 and
            ' %3 = 2.
            Call AppendError(.Errors, "TOO_MANY_DSIPLAY_FIELLDS_FOR_SUBQUERY", .ErrOffset + 81, .Name, "A Sub Query Report may only have one Display Field. There are %1 Display Fields specified for the Sub Query Report [%2]. Please remove %3 of these.", "", "")
            Call AppendError(.Errors, "PROBLEM_PARSING_SUBQUERY", .ErrOffset + 82, .Name, "%1", "", "")
            Call AppendError(.Errors, "SUBQUERY_REPORT_NOT_SUBQUERY_TYPE", .ErrOffset + 83, .Name, "This report is using another report as a Sub Query but the report being used is not of type Sub Query. Please remove the Sub Quey filter and re-add it. The report being referenced is [%1] with ID [%2]", "", "")
            Call AppendError(.Errors, "ORPHANED_SUBQUERY", .ErrOffset + 84, .Name, "This report is referencing another report as a Sub Query but the report being referenced does not exist. The ID of the missing report is [%1]", "", "")
            ' The text states that a valid ID is a positive integer; %1 shows whatever corrupted
            ' value was found, in brackets so that blank or whitespace values stay visible.
            Call AppendError(.Errors, "NONNUMERIC_SUBQUERY_ID", .ErrOffset + 85, .Name, "This report is referencing a Sub Query but the ID for the Sub Query has been corrupted. The ID should be a positive integer value. The ID is currently specified as [%1]. Please rectify the problem.", "", "")
            Call AppendError(.Errors, "NO_REPORTS_AVAILABLE", .ErrOffset + 86, .Name, "There are no available %1 to choose from. Please create one or more before performing this function.", "", "")
            Call AppendError(.Errors, "NO_CHILD_REPORTS_FOR_UNION", .ErrOffset + 87, .Name, "No reports have been specified for inclusion in this Union Report.", "", "")
            ' %1 shows the current setting of the section and key named in the text. The next
            ' entry has the same layout for the configuration-file setting, with its own number.
            Call AppendError(.Errors, "INVALID_UPDATE_REP_FOLDER", .ErrOffset + 88, .Name, "The Update Repository folder specified in the Achemex.ini file cannot be located. Please check that the folder exists and that the Evdavia.ini setting [LIBPATH] in the [UPDATE] section is valid. The current setting is [%1].", "", "")
            Call AppendError(.Errors, "INVALID_UPDATE_INI_FILE", .ErrOffset + 89, .Name, "The Update Configuration file specified in the Achemex.ini file cannot be located. Please check that the file exists and that the Evdavia.ini setting [CONFIG] in the [UPDATE] section is valid. The current setting is [%1].", "", "")
            Call AppendError(.Errors, "CANT_GET_OBJECT", .ErrOffset + 90, .Name, "It was not possible to run an object(%1). It is possible that certain libraries are missing on this workstation. The error returned was [%2].", "", "")
            Call AppendError(.Errors, "PLUPDATE_NOT_REGISTERED", .ErrOffset + 91, .Name, "The Software Updating Library PLUPDATE.DLL is not registered on this workstation. Would you like to attempt to register the library now. If this does not work then you will have to register the component manually. Once this has been done then re-run the Update Module." & vbCrLf & vbCrLf & "Would you like to attempt the library registration now?", "", "")
            Call AppendError(.Errors, "ADDIN_MACRO_FORCED_ABORTED", .ErrOffset + 92, .Name, "The function [%1] failed. The error was : " & vbCrLf & vbCrLf & "%2.", "", "")
            Call AppendError(.Errors, "DESTRUCTIVE_SQL", .ErrOffset + 93, .Name, "A SQL keyword was detected that could modify the database. The keyword was [%1]. Evdavia has rejected the request.", "", "")
            Call AppendError(.Errors, "NON_SELECT_SQL", .ErrOffset + 94, .Name, "The SQL statement is not of type SELECT. It is possible that the SQL could modify the database. Evdavia has rejected the SQL request.", "", "")
            Call AppendError(.Errors, "IMP_OUT_MODULE_OUTDATED", .ErrOffset + 95, .Name, "The import/export module (OBVOLOR.DLL) is out of date. An old version may have been registered on the machine or the Application file may have been updated without updating to the compatable version DLL.", "", "")
            Call AppendError(.Errors, "LOGON_CANCELLED", .ErrOffset + 96, .Name, "Logon Cancelled.", "", "")
            Call AppendError(.Errors, "PERVASIVESQL_ERR", .ErrOffset + 97, .Name, "%1.", "", "")
            Call AppendError(.Errors, "NO_AVAILABLE_LIC", .ErrOffset + 98, .Name, "Cannot change the license type of the workstation [%1] to [%2] due to the current licensing information. Please modify or delete other licenses to allow this.", "", "")
            Call AppendError(.Errors, "USER_CANCELLED", .ErrOffset + 99, .Name, "User Cancelled Operation", "", "")
            Call AppendError(.Errors, "INVALID_LIC_CHECKSUM", .ErrOffset + 100, .Name, "Invalid Check Sum [%1]. Please check that the information you have entered including your License count is correct before trying again.", "", "")
            Call AppendError(.Errors, "FIELD_CANNOT_BE_BLANK", .ErrOffset + 101, .Name, "The property value [%1] cannot be blank. Please enter a value and then apply the changes.", "", "")
            ' States a rule with no markers: the total must be at least the sum of the three named
            ' license counts. For example, counts of 2, 3 and 1 need a total of 6 or more, so a
            ' total of 5 leads to this error. The arithmetic is done by the caller.
            Call AppendError(.Errors, "LIC_COUNT_DISCONTINUITY", .ErrOffset + 102, .Name, "The license count combination is invalid. The Total Licenses cannot be less than the sum of the Report Viewer (PR1), Report Manager (RMG) and Request Server (WEB) licenses.", "", "")
            Call AppendError(.Errors, "MACHINE_TIME_MOVED_BACK", .ErrOffset + 103, .Name, "A Machine date discontinuity has invalidated %2 details. You will need to re-%3 %1. Please contact your Administrator to perform re-%2.", "", "")
            Call AppendError(.Errors, "METABASE_UPD_REQUIRED", .ErrOffset + 104, .Name, "This version of Evdavia requires Metabase Update %1. Please update it by performing Get Software Updates or contact your VAR to have it updated manually.", "", "")
            Call AppendError(.Errors, "CLIENTS_NOT_EXPANDED", .ErrOffset + 105, .Name, "You have not retrieved your client list yet. Please retrieve the list before performing this function.", "", "")
            Call AppendError(.Errors, "SHEET_DOES_NOT_EXIST", .ErrOffset + 106, .Name, "Sheet number %1 does not exist in the Workbook.", "", "")
            Call AppendError(.Errors, "UNION_REP_DELETED_DUE_TO_ERROR", .ErrOffset + 107, .Name, "The Report of ID [%1] in the Union Report failed or was aborted and has caused the Union Report Execution to Abort.", "", "")
            Call AppendError(.Errors, "PARAM_AND_DATA_SHEET_CONFLICT", .ErrOffset + 108, .Name, "The Union Report has the Parameters on Second Sheet option selected but also has a Child report specifying that data be output to this sheet. Please rectify the problem before attempting to run the report.", "", "")
            Call AppendError(.Errors, "CONTAINER_PROTECTED_MODIFY", .ErrOffset + 109, .Name, "This Container is protected and cannot be modified.", "", "")
            Call AppendError(.Errors, "EXPRESSIONS_PROTECTED_MODIFY", .ErrOffset + 110, .Name, "The Expressions in this Container are protected and cannot be modified.", "", "")
            Call AppendError(.Errors, "INVALID_UNLOCK_PIN", .ErrOffset + 111, .Name, "The pin code is invalid. Please obtain a valid pin code from the supplier of the container.", "", "")
            Call AppendError(.Errors, "UNLOCK_INTRUDER_DETECT", .ErrOffset + 112, .Name, "You have exceeded the limit of allowed failed container unlock attempts. Please shut down Evdavia.", "", "")
            Call AppendError(.Errors, "UNSUPPORTED_OLD_METABASE_FORMAT", .ErrOffset + 113, .Name, "Unrecognised file format. Please check that the file is a valid MetaBase update file.", "", "")
            ' %1 is the maximum picture size in bytes as shown to the user; the limit itself is
            ' not held in this routine.
            Call AppendError(.Errors, "PICTURE_SIZE_EXCEED", .ErrOffset + 114, .Name, "The picture file selected is too large. The maximum size allowed is %1 bytes.", "", "")
            Call AppendError(.Errors, "UNSUPPORTED_LICENSE_LEVEL", .ErrOffset + 115, .Name, "Unsupported license level.", "", "")
            Call AppendError(.Errors, "REQUEST_STATUS_NOT_SHELLED", .ErrOffset + 116, .Name, "The request is in the incorrect status. The request must be in Status (%1) to perform this operation.", "", "")
            Call AppendError(.Errors, "REQUEST_DOES_NOT_EXIST", .ErrOffset + 117, .Name, "The request of ID %1 does not exist.", "", "")
            Call AppendError(.Errors, "EXCEL_BUSY", .ErrOffset + 118, .Name, "Excel is busy. It may be that a dialog box is open or that a cell is being edited. Please switch to Excel and complete any pending actions and then try again.", "", "")
            Call AppendError(.Errors, "ACTIVEX_NOT_LOGGED_ON", .ErrOffset + 119, .Name, "Please logon to the Evdavia Application object before perfoming this operation.", "", "")
            Call AppendError(.Errors, "INVALID_EXCEL_RANGE_SPECIFIED", .ErrOffset + 120, .Name, "The Excel Range that you are trying to copy to is invalid. If you have chosen to copy to an active cell and there is no currently active cell then please activate a worksheet cell and try again.", "", "")
            Call AppendError(.Errors, "PICKLIST_NOT_SUPPORTED_BY_REQUESTOR", .ErrOffset + 121, .Name, "The report references as connection that uses a Connection Picklist. Picklists are not supported by the Evdavia Requestor. Please remove the Picklist from the Connection to rectify the problem.", "", "")
            Call AppendError(.Errors, "SOLUTION_DEVELOPER_LICENSE_REQUIRED", .ErrOffset + 122, .Name, "A Solution Developer license is required to run the Solution Branding Manager.", "", "")
            Call AppendError(.Errors, "SUB_QUERY_PARAMETER_COUNT_MISMATCH", .ErrOffset + 123, .Name, "A Sub query for the report has more parameters than the parent report and cannot be executed.", "", "")
            ' Get_EXPRESS_PRODUCT_NAME and Get_STANDARD_PRODUCT_NAME are called while this routine
            ' runs, and their results are fixed into the stored text. If those functions later
            ' return different names, this entry keeps the earlier ones until the collection is
            ' built again. %1 is the action the user tried, for example "export reports" in "You
            ' cannot export reports with ...".
            Call AppendError(.Errors, "FUNCTION_UNAVAILABLE_TO_EXPRESS", .ErrOffset + 124, .Name, "You cannot %1 with " & Get_EXPRESS_PRODUCT_NAME & "." & vbCrLf & vbCrLf & "Please upgrade to " & Get_STANDARD_PRODUCT_NAME & " to use this feature.", "", "")
            Call AppendError(.Errors, "EXPRESS_LICENCES_USED", .ErrOffset + 125, .Name, "The single " & Get_EXPRESS_PRODUCT_NAME & " licenses is currently assigned to another workstations. Either your upgrade to " & Get_STANDARD_PRODUCT_NAME & " or move the license to this workstation.", "", "")
            Call AppendError(.Errors, "TIMEBOMB_HACK_ALERT", .ErrOffset + 126, .Name, "The free trial period %1 has been invalidated. The application cannot continue to function without a valid license.", "", "")
            Call AppendError(.Errors, "TIMEBOMB_REG_ERR", .ErrOffset + 127, .Name, "An error occurred while configuring " & Get_EXPRESS_PRODUCT_NAME & ".", "", "")
            Call AppendError(.Errors, "EVAL_LICENSE_EXPIRED", .ErrOffset + 128, .Name, "The default evaluation license for " & Get_EXPRESS_PRODUCT_NAME & " has expired and the software needs to be enabled online. " & vbCrLf & vbCrLf & "To extend your evaluation period or to purchase " & Get_EXPRESS_PRODUCT_NAME & " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & "To contact us or for more contact information please go to http://www.vendor.example/contact_us.htm.", "", "")
            Call AppendError(.Errors, "FUNCTION_UNAVAILABLE_TO_EVALUATION", .ErrOffset + 129, .Name, "You cannot %1 with " & Get_DEMO_PRODUCT_NAME & "." & vbCrLf & vbCrLf & "Please upgrade to " & Get_STANDARD_PRODUCT_NAME & " to use this feature.", "", "")
            Call AppendError(.Errors, "WORKSTATION_NAME_CHANGE_ALERT", .ErrOffset + 130, .Name, Get_EXPRESS_PRODUCT_NAME & " license has been invalidated due to an incorrect workstation name (%1). Please revert to the original machine name (%2) to continue using the unregistered version of " & Get_EXPRESS_PRODUCT_NAME & " or register the product.", "", "")
            ' VB6.Format turns the date from Get_EXPRESS_DEMO_COMPILE_USAGE_DATE into text with
            ' the pattern dd MMMM yyyy: a two-digit day, the full month name and a four-digit
            ' year. Formatting happens once, at build time, so the stored message has a fixed date
            ' and no marker for it.
            Call AppendError(.Errors, "EXPRESS_COMPILE_DATE_PASSED", .ErrOffset + 131, .Name, "This version of " & Get_EXPRESS_PRODUCT_NAME & " can only be run in unregistered mode up until " & VB6.Format(Get_EXPRESS_DEMO_COMPILE_USAGE_DATE, "dd MMMM yyyy") & ". Please upgrade the software to continue using it in this mode or register the product." & vbCrLf & vbCrLf & "To extend your evaluation period or to purchase " & Get_EXPRESS_PRODUCT_NAME & " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & "To contact us or for more contact information please go to http://www.vendor.example/contact_us.htm.", "", "")
            Call AppendError(.Errors, "NOT_A_REAL_COMPANY", .ErrOffset + 132, .Name, "[%1] is a reserved Evdavia company name. You may not perform this action with this company name.", "", "")
            Call AppendError(.Errors, "DRIVER_NOT_SUPPORT_SUBQUERY", .ErrOffset + 133, .Name, "The report of name [%1] and id [%2] has Sub Queries defined for it but the underlying Connection Type or Driver [%3] does not support Sub Queries." & vbCrLf & vbCrLf & "To rectify the problem please remove all Sub Queries from the report.", "", "")
            Call AppendError(.Errors, "DRIVER_NOT_SUPPORT_DISTINCT", .ErrOffset + 134, .Name, "The report of name [%1] and id [%2] has the Distinct Rows option set but the underlying Connection Type or Driver [%3] does not support Distinct syntax." & vbCrLf & vbCrLf & "To rectify the problem please switch off the Show Distict Rows option on the report.", "", "")
            Call AppendError(.Errors, "INVALID_PARAM_COUNT", .ErrOffset + 135, .Name, "An invalid number of parameters were supplied to the report.", "", "")
            Call AppendError(.Errors, "CANNOT_COPY_PROTECTED_EXPRESSION", .ErrOffset + 136, .Name, "The Expression is locked and cannot be copied.", "", "")
            Call AppendError(.Errors, "INCOMPATIBLE_EXPRESSION_TYPE", .ErrOffset + 137, .Name, "The Expression type is incompatible with this Container Type.", "", "")
            Call AppendError(.Errors, "UNSPECIFIED_VARIABLE", .ErrOffset + 138, .Name, "The SQL statement contains %1 unsupplied Evdavia Variable(s). If the Variable(s) are Pass Through Variables then please add these as parameters to your reports. If they are Custom System Variable please make sure they have been defined in the Evdavia.ini file." & vbCrLf & vbCrLf & "The unsupplied Variables are (%2). ", "", "")
            Call AppendError(.Errors, "BLANK_CONTAINER_SOURCE", .ErrOffset + 139, .Name, "The Container Source property is blank. Please correct this before adding expressions.", "", "")
            ' Eleven entries, SQL_EXEC_ERROR_0 through SQL_EXEC_ERROR_10, each with template %1.
            ' The key's suffix n maps to ErrOffset + 140 + n, so SQL_EXEC_ERROR_7, for example, is
            ' ErrOffset + 147. This gives a range of distinct numbers whose text comes entirely
            ' from the caller.
            Call AppendError(.Errors, "SQL_EXEC_ERROR_0", .ErrOffset + 140, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_1", .ErrOffset + 141, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_2", .ErrOffset + 142, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_3", .ErrOffset + 143, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_4", .ErrOffset + 144, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_5", .ErrOffset + 145, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_6", .ErrOffset + 146, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_7", .ErrOffset + 147, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_8", .ErrOffset + 148, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_9", .ErrOffset + 149, .Name, "%1", "", "")
            Call AppendError(.Errors, "SQL_EXEC_ERROR_10", .ErrOffset + 150, .Name, "%1", "", "")
            Call AppendError(.Errors, "DISTRIB_ITEMS_EXIST", .ErrOffset + 151, .Name, "There are distribution items asigned to this payment.  Please delete them first and try again", "", "")
            ' This template uses vbNewLine where earlier ones use vbCrLf; both insert the same
            ' carriage-return line-feed pair, so the layout does not change. %1 is the macro or
            ' function name and %2 the error, each in its own paragraph.
            Call AppendError(.Errors, "ERROR_RUNNING_MACRO_FORCE_ABORT", .ErrOffset + 152, .Name, "An error occurred while attempting to run the macro or add-in function [%1]. The error was :" & vbNewLine & vbNewLine & "%2" & vbNewLine & vbNewLine & "The report will abort.", "", "")
            Call AppendError(.Errors, "FUNCTION_UNAVAILABLE_TO_LOW_EDITION", .ErrOffset + 153, .Name, "You cannot %1 with " & Get_INTEGRATED_PRODUCT_NAME_LOW & "." & vbCrLf & vbCrLf & "Please upgrade to " & Get_INTEGRATED_PRODUCT_NAME_HIGH & " to use this feature.", "", "")
            Call AppendError(.Errors, "PVS_NOT_INSTALLED_OR_BROKEN", .ErrOffset + 154, .Name, "Evdavia cannot connect to the Pervasive Client components. It is most likely that they are not installed or not functioning correctly. The error returned was:-" & vbNewLine & vbNewLine & "%1" & vbNewLine & vbNewLine & "Please rectify the problem before running Evdavia.", "", "")
            Call AppendError(.Errors, "NO_DDF_FILES", .ErrOffset + 155, .Name, "There are no DDF files in that folder.", "", "")
            Call AppendError(.Errors, "NO_DAT_FILES", .ErrOffset + 156, .Name, "There are no DAT files in that folder.", "", "")
            Call AppendError(.Errors, "PRODUCT_NOT_LICENSED_FOR_PASTEL_PARTNER", .ErrOffset + 157, .Name, "The Pastel Business Intelligence Centre module evaluation period has expired. Please contact your Pastel VAR to purchase it.", "", "")
            ' Get_INTEGRATED_PRODUCT_NAME is evaluated at build time like the other product-name
            ' calls. %1 is the file that could not be created and %2 the error, which stands alone
            ' after two blank lines.
            Call AppendError(.Errors, "CANT_INSTANTIATE_PASTEL_REG_OBJECT", .ErrOffset + 158, .Name, "An error occurred while trying to check whether the " & Get_INTEGRATED_PRODUCT_NAME & " module is licensed. The file %1 is either not installed or not registered." & vbCrLf & vbCrLf & "Please rectify the problem and then try again." & vbCrLf & vbCrLf & "The error that occurred was :- " & vbCrLf & vbCrLf & "%2", "", "")
            Call AppendError(.Errors, "NO_PERVASIVE_DATABASE_NAME", .ErrOffset + 159, .Name, "A Pervasive Database Name for the pastel company data set does not exist and must be created before you can access the data in this company.", "", "")
            Call AppendError(.Errors, "PASTEL_EVAL_LICENSE_EXPIRED", .ErrOffset + 160, .Name, "The evaluation period for the " & Get_INTEGRATED_PRODUCT_NAME & " module has expired." & vbCrLf & vbCrLf & "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your Pastel VAR.", "", "")
            Call AppendError(.Errors, "PASTEL_AUTOCONNECT_FAILED_TO_CREATE_DB", .ErrOffset + 161, .Name, "The Pastel Auto Connection system failed to create a link to your data. The error returned was:- " & vbNewLine & vbNewLine & "%1", "", "")
            ' %1 is used twice, once in the opening sentence and once in the closing advice, so
            ' the installation location supplied appears in both places; %2 carries the error
            ' between them.
            Call AppendError(.Errors, "ERROR_MIGRATING_SERVER", .ErrOffset + 162, .Name, "An error occurred while trying to initialise the registered installation located at [%1]. The error returned was:- " & vbNewLine & vbNewLine & "%2" & vbNewLine & vbNewLine & "Please verify that the registered Pastel server location [%1] exists and is accessible if on a network.", "", "")
            Call AppendError(.Errors, "PASTEL_REGISTERED_AREA_NOT_EXIST", .ErrOffset + 163, .Name, "Cannot locate the Pastel registered installation located at [%1].", "", "")
            Call AppendError(.Errors, "XL_INSTANTIATE_ERR", .ErrOffset + 164, .Name, "It was not possible to open Microsoft Excel. If it is not installed please install it. The error that occurred was: - " & vbNewLine & vbNewLine & "%1.", "", "")
            Call AppendError(.Errors, "EVO_DIRECT_LAUNCH_NOT_ALLOWED", .ErrOffset + 165, .Name, "Please launch the Pastel Business Intelligence Centre from within Evolution.", "", "")
            Call AppendError(.Errors, "EVO_DLL_EXCEPTION_GET_META_PATH", .ErrOffset + 166, .Name, "An error occurred trying to retrieve the MetaData path for the Evolution Company. The error returned was:" & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "EVO_META_PATH_NOT_EXISTS", .ErrOffset + 167, .Name, "The MetaData folder specified in the Evolution Company does not exist. Please create it. The folder specified is: " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "TRIAL_PERIOD_EXPIRED", .ErrOffset + 168, .Name, "The trial license has expired. To obtain a license please contact your reseller.", "", "")
            Call AppendError(.Errors, "MIGRATE_EVO_TIME_BOMB", .ErrOffset + 169, .Name, "An error occurred migrating the trial period for BICEvolution. The error was: - " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "ALR_DEFINED_ERROR", .ErrOffset + 170, .Name, "%1", "", "")
            Call AppendError(.Errors, "ALR_FILE_MISSING", .ErrOffset + 171, .Name, "The upgrade file [%1] does not exist. " & vbNewLine & vbNewLine & "The file is required to perform the upgrade." & vbNewLine & vbNewLine & "Please ensure the file exists before trying to perform the upgrade.", "", "")
            Call AppendError(.Errors, "PASTEL_EVAL_LICENSE_BYPASSED", .ErrOffset + 172, .Name, "The evaluation period for the " & Get_INTEGRATED_PRODUCT_NAME & " module has been bypassed." & vbCrLf & vbCrLf & "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your Pastel VAR.", "", "")
            Call AppendError(.Errors, "EVAL_LICENSE_BYPASSED", .ErrOffset + 173, .Name, "The default evaluation license for " & Get_EXPRESS_PRODUCT_NAME & " has been bypassed and the software needs to be enabled online. " & vbCrLf & vbCrLf & "To extend your evaluation period or to purchase " & Get_EXPRESS_PRODUCT_NAME & " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & "To contact us or for more contact information please go to http://www.vendor.example/contact_us.htm.", "", "")
            Call AppendError(.Errors, "TRIAL_PERIOD_BYPASSED", .ErrOffset + 174, .Name, "The trial license has been bypassed. To obtain a license please contact your reseller.", "", "")
            Call AppendError(.Errors, "TIMEBOMB_PERMISSION_ERROR", .ErrOffset + 175, .Name, "%1", "", "")
            Call AppendError(.Errors, "TIMEBOMB_CREATE_PERMISSION_ERROR", .ErrOffset + 176, .Name, "%1", "", "")
            Call AppendError(.Errors, "COULD_NOT_WRITE_TO_SVD", .ErrOffset + 177, .Name, "It was not possible to write to the MetaData Repository." & vbNewLine & vbNewLine & "Please make sure that there are sufficient user permissions on the evdavia.svd file and that the file attributes are not set to read only." & vbNewLine & vbNewLine & "The error returned was: " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "SVD_MISSING", .ErrOffset + 178, .Name, "It was not possible to connect to the MetaData Repository." & vbNewLine & vbNewLine & "Please make sure that the evdavia.svd file exists.", "", "")
            Call AppendError(.Errors, "PASTEL_EVAL_LICENSE_TEMINAL_SERVER", .ErrOffset + 179, .Name, "The " & Get_INTEGRATED_PRODUCT_NAME & " cannot be run in evaluation mode on Windows Terminal Server." & vbCrLf & vbCrLf & "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your Pastel VAR.", "", "")
            Call AppendError(.Errors, "EVAL_LICENSE_TEMINAL_SERVER", .ErrOffset + 180, .Name, Get_EXPRESS_PRODUCT_NAME & " has been bypassed and the software needs to be enabled online. " & vbCrLf & vbCrLf & "To purchase " & Get_EXPRESS_PRODUCT_NAME & " please contact Evdavia Support or your Evdavia VAR." & vbCrLf & vbCrLf & "To contact us or for more contact information please go to http://www.vendor.example/contact_us.htm.", "", "")
            Call AppendError(.Errors, "TRIAL_PERIOD_INVALID_ON_TERMINAL_SERVER", .ErrOffset + 181, .Name, "The Trial license cannot be used on a Terminal Server Installation. To obtain a valid license please contact your reseller.", "", "")
            Call AppendError(.Errors, "NO_DDF_FILE_PATH_SUPPLIED", .ErrOffset + 182, .Name, "No DDF file path was supplied.", "", "")
            ' Four values: the DDF file list (%1), the source folder (%2), the destination folder
            ' (%3) and the error (%4). The error is set apart by blank lines before and after it.
            Call AppendError(.Errors, "COPY_DDF_ERROR", .ErrOffset + 183, .Name, "An error occurred copying the DDF files (%1) from the folder [%2] into the folder [%3]." & vbCrLf & vbCrLf & "The error was: - " & vbCrLf & vbCrLf & "%4" & vbCrLf & vbCrLf & "You can manually copy these files across to rectify the problem if you are experiencing permission problems.", "", "")
            Call AppendError(.Errors, "NO_DAT_FILES_IN_FOLDER", .ErrOffset + 184, .Name, "There are no DAT files in the folder [%1].", "", "")
            Call AppendError(.Errors, "OLD_ISACTREG_VERSION", .ErrOffset + 185, .Name, "An old version of IsActReg.dll appears to be installed. This version of the BIC cannot function without an updated version.", "", "")
            Call AppendError(.Errors, "CUBE_DATA_SHEET_CONFLICT", .ErrOffset + 186, .Name, "The Union Report has a Cube Sub Report that outputs data to the same sheet as another Sub Report.  A Cube Sub Report cannot output data to the same worksheet as another Sub Report, it must output data to a new sheet. Please rectify the problem before attempting to run the report.", "", "")
            Call AppendError(.Errors, "INVALID_CUBE_INI_FILE", .ErrOffset + 187, .Name, "The file path specified in the INI file is invalid.  Please check the Evdavia.ini setting [DefaultCubeFilePath] in the [CUBE] section . The current setting is [%1].", "", "")
            Call AppendError(.Errors, "INVALID_CUBE_EXT", .ErrOffset + 188, .Name, "The file [%1] is not a valid Cube File.  Cube files have an extension of [.cub].", "", "")
            Call AppendError(.Errors, "INVALID_CMDLINE_PARAM", .ErrOffset + 189, .Name, "The command line parameters supplied are invalid.  Please rectify the problem before running Evdavia.", "", "")
            Call AppendError(.Errors, "CUBE_OUTPUT_CONFLICT", .ErrOffset + 190, .Name, "A conflict exists.  The cube file [%1] is used by another Cube Definition, [%2]." & vbCrLf & "Each Cube Definition must output to a unique cub file." & vbCrLf & vbCrLf & "Please change the cub file path and try again.", "", "")
            Call AppendError(.Errors, "CUBE_GENERATE_CANCELLED", .ErrOffset + 191, .Name, "Cube generation has been cancelled.", "", "")
            ' The trailing underscore continues the statement on the next source line, and & joins
            ' the two literal parts into one string. The line break in the stored text therefore
            ' comes only from vbCrLf, not from the source layout. The next two entries use the
            ' same pattern.
            Call AppendError(.Errors, "CUBEDEF_NO_DIMENSIONS", .ErrOffset + 192, .Name, "The Cube Definition [%1] does not contain any Dimensions." & vbCrLf & _
                             "At least one Dimension must be specified.", "", "")
            Call AppendError(.Errors, "CUBEDEF_NO_LEVELS", .ErrOffset + 193, .Name, "The Dimension [%1] does not contain any levels." & vbCrLf & _
                             "At least one level must be specified.", "", "")
            Call AppendError(.Errors, "CUBEDEF_NO_MEASURES", .ErrOffset + 194, .Name, "The Cube Definition [%1] does not contain any Measures." & vbCrLf & _
                             "At least one Measure must be specified.", "", "")
            Call AppendError(.Errors, "METADATA_CREATE_PERMISSION_ERROR", .ErrOffset + 195, .Name, "You do not have sufficient privileges to install the MetaData to [%1]. Please ensure you have read/write access to this folder and then re-launch the application to install the MetaData.", "", "")
            ' Shares ErrOffset + 195 with the entry above. One names a missing permission to
            ' install the MetaData and the other a missing permission to create a folder; %1 is
            ' the path in both, and the key is what separates them.
            Call AppendError(.Errors, "METADATA_CREATE_FOLDER_PERMISSION_ERROR", .ErrOffset + 195, .Name, "You do not have sufficient privileges to create a folder in [%1]. Please ensure you have read/write access to this folder and then re-launch the application to install the MetaData.", "", "")
            Call AppendError(.Errors, "INSTANCE_PATH_NOT_EXISTS", .ErrOffset + 196, .Name, "The report instance folder [%1] does not exist. Please create the folder.", "", "")
            Call AppendError(.Errors, "AUDIT_PATH_NOT_EXISTS", .ErrOffset + 197, .Name, "The report instance audit folder [%1] does not exist. Please create the folder.", "", "")
            Call AppendError(.Errors, "CANT_PERFORM_FUNCTION_WITH_THIS_VER", .ErrOffset + 198, .Name, "You cannot perform this function with this %1 version of the software. Please obtain a full version of the software to perform this function", "", "")
            Call AppendError(.Errors, "BUILD_INCOMPATIBLE_WITH_SVD", .ErrOffset + 199, .Name, "This version of the software cannot be used with this set of MetaData. Please use the %1 version of the software to access it.", "", "")
            Call AppendError(.Errors, "NO_LOOKUP_CSVLIST", .ErrOffset + 200, .Name, "No Comma Seperated list has been entered for the lookup.", "", "")
            Call AppendError(.Errors, "CUBES_NOT_SUPPORTED_IN_EXCEL_VERSION", .ErrOffset + 201, .Name, "Cube reports are not supported with this version of Excel.  Please upgrade your Excel to run Cube Reports.", "", "")
            Call AppendError(.Errors, "PASSWORD_CONFIRM_FAIL", .ErrOffset + 202, .Name, "Your confirmation password did not match. Please try again.", "", "")
            Call AppendError(.Errors, "PASSWORD_INCORRECT", .ErrOffset + 203, .Name, "Incorrect password.", "", "")
            Call AppendError(.Errors, "NO_OLAP_LIC", .ErrOffset + 204, .Name, "Your Evdavia installation is not licensed to allow use of the OLAP Manager components. Please contact your VAR to rectify this.", "", "")
            Call AppendError(.Errors, "DIRECT_LAUNCH_NOT_ALLOWED", .ErrOffset + 205, .Name, "Cannot launch the application directly.", "", "")
            Call AppendError(.Errors, "DIRECT_MODULE_LAUNCH_NOT_ALLOWED", .ErrOffset + 206, .Name, "Cannot launch the %1 module from this product.", "", "")
            ' Four double quotes make a string holding one quote character, and the "" inside the
            ' closing literal adds another. With the application folder passed through WrapPath
            ' and an assembly name of App, the sample reads "<folder>App.exe" -2C:\MyDataFolder,
            ' with the path in quotes. Both values are read from My.Application.Info when this
            ' routine runs.
            Call AppendError(.Errors, "NO_AUTOCONNECT_COMPANY_FOLDER", .ErrOffset + 207, .Name, "No autoconnect data folder was specified. A path to a data set must be specified. Please pass the data folder in as a command line parameter in the form -2[Path] e.g." & vbCrLf & vbCrLf & _
                                    """" & WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".exe"" -2C:\MyDataFolder", "", "")
            ' The doubled quotes produce literal quotes in the sample line. With an assembly name
            ' of App, it reads App.Application.SessionVariable("@AUTO_CONN_CATALOG@") =
            ' "C:\MyDataFolder", written out as a one-line code example for the user.
            Call AppendError(.Errors, "NO_AUTOCONNECT_COMPANY_FOLDER_COM", .ErrOffset + 208, .Name, "No autoconnect data folder was specified. A path to a data set must be specified. Please pass the data folder in as a session variable to the Application Object. e.g. (Visual Basic 6)" & vbCrLf & vbCrLf & _
                                        My.Application.Info.AssemblyName & ".Application.SessionVariable(""@AUTO_CONN_CATALOG@"") = ""C:\MyDataFolder""", "", "")
            Call AppendError(.Errors, "SPECIFIED_DATA_PATH_DOES_NOT_EXIST", .ErrOffset + 209, .Name, "The Data Path [%1] specified does not exist.", "", "")
            Call AppendError(.Errors, "CANT_INSTANTIATE_SYBIZ_REG_OBJECT", .ErrOffset + 210, .Name, "An error occurred while trying to check whether " & Get_INTEGRATED_PRODUCT_NAME & " module is licensed. The file %1 is either not installed or not registered." & vbCrLf & vbCrLf & "Please rectify the problem and then try again." & vbCrLf & vbCrLf & "The error that occurred was :- " & vbCrLf & vbCrLf & "%2", "", "")
            Call AppendError(.Errors, "PRODUCT_NOT_LICENSED_FOR_SYBIZ_VISION", .ErrOffset + 211, .Name, "The Sybiz Business Intelligence Centre module evaluation period has expired. Please contact your Sybiz or your Value Added Reseller to purchase it.", "", "")
            ' %1 is the user's level and %2 the level the report requires. The next entry uses the
            ' same two markers for actions on reports, where %2 is the minimum level.
            Call AppendError(.Errors, "USER_LEVEL_TO_LOW_FOR_REPORT_RUN", .ErrOffset + 212, .Name, "The user level [%1] is too low to run this report which has a Access Level of [%2] specified. Please logon with a different Access Level to run the report.", "", "")
            Call AppendError(.Errors, "USER_LEVEL_TO_LOW_FOR_REPORT_ACTION", .ErrOffset + 213, .Name, "The user level [%1] is too low to perform this function on reports. Please logon with an Access Level of %2 or greater and try again.", "", "")
            Call AppendError(.Errors, "OLD_DLL_VERSION", .ErrOffset + 214, .Name, "The version of the registered DLL file [%1] is too old for use with the application. The DLL should be version [%2] or higher. The current registered version is [%3]. Please install and register an updated version of the file.", "", "")
            Call AppendError(.Errors, "OLD_DLL_VERSION_PATH_KNOWN", .ErrOffset + 215, .Name, "The version of the registered DLL file [%1] is too old for use with the application. The DLL should be version [%2] or higher. The current registered version is [%3]. Please install and register an updated version of the file." & vbCrLf & vbCrLf & "The current registered version resides in [%4]", "", "")
            Call AppendError(.Errors, "NO_LAUNCH_MODE_SPECIFIED", .ErrOffset + 216, .Name, "No Launch Mode Specified.", "", "")
            Call AppendError(.Errors, "VIP_UDD_FILE_MISSING", .ErrOffset + 217, .Name, "The required VIP UDD file [%1] does not exist." & vbCrLf & vbCrLf & "Please make sure the file exists before attempting to use Evdavia.", "", "")
            Call AppendError(.Errors, "USER_MAINT_LEVEL_TO_LOW_FOR_ACTION", .ErrOffset + 218, .Name, "The Report Maintenance level [%1] is too low to perform this function. Please logon with Report Maintenance Level of [%2] or greater and try again.", "", "")
            Call AppendError(.Errors, "NO_VIP_DATA_PATH_SPECIFIED", .ErrOffset + 219, .Name, "No VIP Data path was specified.", "", "")
            Call AppendError(.Errors, "NO_VIP_COMPANY_SPECIFIED", .ErrOffset + 220, .Name, "No VIP Company Number was specified.", "", "")
            Call AppendError(.Errors, "NO_VIP_COMPANY_DSN_SPECIFIED", .ErrOffset + 221, .Name, "No VIP DSN Name was specified.", "", "")
            Call AppendError(.Errors, "NO_VIP_ODBC_LOGON_SPECIFIED", .ErrOffset + 222, .Name, "No VIP ODBC Logon was specified.", "", "")
            Call AppendError(.Errors, "NO_VIP_ODBC_PASSWORD_SPECIFIED", .ErrOffset + 223, .Name, "No VIP ODBC Logon Password was specified.", "", "")
            Call AppendError(.Errors, "NO_VIP_USER_LEVEL_SPECIFIED", .ErrOffset + 224, .Name, "No VIP User Level was specified.", "", "")
            Call AppendError(.Errors, "NO_VIP_USER_MAINT_SPECIFIED", .ErrOffset + 225, .Name, "No VIP Maintainence Level was specified.", "", "")
            ' The allowed range, 1 to 5 inclusive, is stated only in the text, and the next entry
            ' likewise lists the three allowed letters. Neither range is checked here; %1 echoes
            ' the rejected value.
            Call AppendError(.Errors, "INVALID_VIP_USER_LEVEL_SPECIFIED", .ErrOffset + 226, .Name, "Invalid VIP User Level specified (%1). Level must be inclusively between 1 and 5.", "", "")
            Call AppendError(.Errors, "INVALID_VIP_MAINT_LEVEL_SPECIFIED", .ErrOffset + 227, .Name, "Invalid VIP Maintainence Level specified (%1). Level must be F, V OR N.", "", "")
            ' Carries the same text as DIRECT_LAUNCH_NOT_ALLOWED but its own number, ErrOffset +
            ' 228. The user sees identical wording for both conditions, while the key and number
            ' keep them separate.
            Call AppendError(.Errors, "INVALID_LAUNCH_PASSWORD", .ErrOffset + 228, .Name, "Cannot launch the application directly.", "", "")
            Call AppendError(.Errors, "COULD_NOT_CREATE_VIP_DSN", .ErrOffset + 229, .Name, "Could not create the DSN [%1] for accessing the VIP company.", "", "")
            Call AppendError(.Errors, "VIP_ODBC_DRIVER_NOT_INSTALLED", .ErrOffset + 230, .Name, "[%1] is not installed." & vbCrLf & vbCrLf & _
                                    "Would you like to launch the Wizard to help install these?", "", "")
            ' %2 (the folder) appears in the text before %1 (the file list). The template ends
            ' with two line breaks, so whatever is shown after it starts after a blank line.
            Call AppendError(.Errors, "SOME_VIP_DLLS_ALREADY_EXIST", .ErrOffset + 231, .Name, "Some of the DLL file that the wizard needs to install already exists in [%2]:" & vbCrLf & vbCrLf & "%1" & vbCrLf & vbCrLf, "", "")
            ' A three-part statement joined with continuation lines. %1 appears three times and %2
            ' twice, so each supplied value fills all of its positions.
            Call AppendError(.Errors, "TRANSOFT_ALREADY_INSTALLED_SO_ABORT", .ErrOffset + 232, .Name, "The %1 drivers are installed on this machine." & vbCrLf & vbCrLf & _
                                    "Continuing with the installation of %2 could cause problems with %1. These drivers may be being used by other applications." & vbCrLf & vbCrLf & _
                                    "Please contact Support to help you manually install %2", "", "")
            Call AppendError(.Errors, "COUL_NOT_BACKUP_DLL_FILES", .ErrOffset + 233, .Name, "Could not backup the files to %1. The Wizard will not attempt to install the drivers.", "", "")
            Call AppendError(.Errors, "VIP_ODBC_DRIVER_INSTALLED_OVERWRITE", .ErrOffset + 234, .Name, "[%1] is already installed and will be over written if you re-run the wizard." & vbCrLf & vbCrLf & _
                                    "Would you like to launch the Wizard to re-install these files?", "", "")
            Call AppendError(.Errors, "VIP_ODBC_FOLDER_NOT_EXIST", .ErrOffset + 235, .Name, "The install folder that should contain the VIP ODBC setup files specified [%1] does not exist.", "", "")
            Call AppendError(.Errors, "PRODUCT_NOT_LICENSED_FOR_SYSTEM", .ErrOffset + 236, .Name, "The " & Get_INTEGRATED_PRODUCT_NAME & " module evaluation period has expired. Please contact your reseller to purchase it.", "", "")
            ' %1 is the error and %2 the range name, each in its own paragraph. The next entry has
            ' the same layout for adding a named range rather than removing one.
            Call AppendError(.Errors, "ERROR_REMOVING_NAMING_RANGES", .ErrOffset + 237, .Name, "An error occurred while attempting to remove a named range. The error was [%1]." & vbCrLf & vbCrLf & "RANGE NAME : %2" & vbCrLf & vbCrLf & "The report will continue to run but it may be incorrect.", "", "")
            Call AppendError(.Errors, "ERROR_NAMING_RANGES_SPECIFIC", .ErrOffset + 238, .Name, "An error occurred while attempting to add a named range. The error was [%1]." & vbCrLf & vbCrLf & "RANGE NAME : %2" & vbCrLf & vbCrLf & "The report will continue to run but it may be incorrect.", "", "")
            ' %1 is placed after a blank line at the end of the long instruction text, which suits
            ' a line-by-line list of the reports that remain.
            Call AppendError(.Errors, "DEL_CHILDREN_REPORTS_FIRST", .ErrOffset + 239, .Name, "You cannot delete a folder if it contains reports. If you wish to delete this folder then delete all its reports first. If you do not see reports in this folder then it may be because they are hidden. Select the Home object and choose Tools > Show Hidden Reports. Then refresh re-open folder and delete all reports before deleting the folder. The remaining reports in the folder are : " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "EXCEL_VERSION_DOES_NOT_SUPPORT_FILE_TYPE", .ErrOffset + 240, .Name, "Version %1 of Excel does not support files of type [%2]" & vbCrLf & vbCrLf & _
                                    "Please upgrade your version of Excel to use this file format.", "", "")
            Call AppendError(.Errors, "EXCEL_FILE_FORMAT_NOT_KNOWN", .ErrOffset + 241, .Name, "The specified file format is not known.", "", "")
            Call AppendError(.Errors, "EXCEL_PDF_ADDIN_NOT_INSTALLED", .ErrOffset + 242, .Name, "The Office Add-In [SaveAsPDFandXPS] is not installed. Please install it before trying to generate PDF files.", "", "")
            Call AppendError(.Errors, "FUNCTION_NOT_SUPPORTED_BY_EXCEL_VERSION", .ErrOffset + 243, .Name, "%1 is not supported by Excel Version %2. Please upgrade to Excel 12 to use this feature.", "", "")
            Call AppendError(.Errors, "PASTEL_AUDIT_FIN_STATEMENT_NOT_REGISTERED", .ErrOffset + 244, .Name, "This report can only be used when the %1 Module is licensed. Please contact Pastel to obtain a license for the module.", "", "")
            Call AppendError(.Errors, "NO_DSNS_FOR_FILTER", .ErrOffset + 245, .Name, "There are no DSNs for the driver filter specified : [%1].", "", "")
            Call AppendError(.Errors, "PASSWORD_TOO_LONG", .ErrOffset + 246, .Name, "The specified password is too long.", "", "")
            Call AppendError(.Errors, "CONNECTION_DOES_NOT_EXIST", .ErrOffset + 247, .Name, "The connection named [%1] does not exist.", "", "")
            Call AppendError(.Errors, "TIMEBOMB_UNEXPECTED_ERROR", .ErrOffset + 248, .Name, "An unexpected error occured while checking the trial period. The error was: - " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "REPORT_OF_CODE_DOES_NOT_EXIST", .ErrOffset + 249, .Name, "The report of code [%1] does not exists in the MetaData set.", "", "")
            Call AppendError(.Errors, "ERROR_CHECKING_AUDITOR_REGISTRATION", .ErrOffset + 250, .Name, "An unhandled exception was raised by IsActReg9.dll. The error was:- " & vbNewLine & vbNewLine & "%1" & vbNewLine & vbNewLine & "The application cannot continue.", "", "")
            Call AppendError(.Errors, "DATA_PUMP_ERROR", .ErrOffset + 251, .Name, "An error occurred executing the ETL Unit. The error was:- " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "ETL_TARGET_CONNECTION_NOT_SPECIFIED", .ErrOffset + 252, .Name, "The ETL Unit [%1] does not have Target Connection Specified.", "", "")
            ' %1 is the unit name and %2 its load type, the data load type the text says requires
            ' a unique key.
            Call AppendError(.Errors, "ETL_TARGET_NEEDS_UNIQUE_KEY", .ErrOffset + 253, .Name, "The ETL Unit [%1] requires a Unique Key to be specified as it is of data load type [%2].", "", "")
            Call AppendError(.Errors, "ETL_TARGET_KEY_NOT_FOUND", .ErrOffset + 254, .Name, "The specified ETL Target Key [%1] cannot be found and therefor uniqueness cannot be established.", "", "")
            Call AppendError(.Errors, "ETL_SCRIPT_EMPTY", .ErrOffset + 255, .Name, "The specified SQL Script [%1] has no SQL statements.", "", "")
            Call AppendError(.Errors, "NO_ETL_LIC", .ErrOffset + 256, .Name, "Your Evdavia installation is not licensed to allow use of the ETL Manager components. Please contact your VAR to rectify this.", "", "")
            Call AppendError(.Errors, "METADATA_ALREADY_EXISTS", .ErrOffset + 257, .Name, "A MetaData Set already exists in this folder and cannot be overwritten.", "", "")
            Call AppendError(.Errors, "FIELD_EXPECTS_A_DATE", .ErrOffset + 258, .Name, "The field [%1] is not a date. The field [%2] expects a date value.", "", "")
            Call AppendError(.Errors, "FIELD_EXPECTS_A_NUMBER", .ErrOffset + 259, .Name, "The field [%1] is not a number. The field [%2] expects a numeric value.", "", "")
            Call AppendError(.Errors, "NO_DATA_FOR_CUBE", .ErrOffset + 260, .Name, "The underlying Data Container for the Cube Definition returned no rows to populate the cube with.", "", "")
            ' %1 is the folder and %2 the error raised while trying to create it; the error text
            ' follows after a blank line.
            Call AppendError(.Errors, "CUBE_FOLDER_NOT_EXIST", .ErrOffset + 261, .Name, "The folder %1 where the Cube needs to be created does not exist and could not be created due to error" & vbNewLine & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "NO_TARGET_FILE_SPECIFIED_FOR_FILECOPY", .ErrOffset + 262, .Name, "No target file specified for the FILECOPY command. The command was " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "SPECFIED_SHEET_FOR_RANGE_CLEAR_DOES_NTO_EXIST", .ErrOffset + 263, .Name, "The sheet [%1] that was specified in the 'Clear Additional Ranges on Save Excel Template' property does not exist.", "", "")
            Call AppendError(.Errors, "SPECFIED_RANGE_FOR_RANGE_CLEAR_DOES_NTO_EXIST", .ErrOffset + 264, .Name, "The range [%1] that was specified in the 'Clear Additional Ranges on Save Excel Template'  property does not exist.", "", "")
            Call AppendError(.Errors, "ALC_DATE_DIM_TABLE_DOES_NOT_EXIST", .ErrOffset + 265, .Name, "The Required Date Dimension Tablle [%1] does not exist.", "", "")
            Call AppendError(.Errors, "CUBE_FAIL_EXPRESSION_PROBLEMS", .ErrOffset + 266, .Name, "An error occurred attempting to generate the cube. It is possible that the underlying data Container is problematic.", "", "")
            Call AppendError(.Errors, "CUBE_FAILED_DUE_TO_CONTAINER", .ErrOffset + 267, .Name, "The cube failed to generate due to a problem with the underlying container. On parsing the container the error was returned:- " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "CUBE_FAILED_DUE_NON_NUMERIC_SUM", .ErrOffset + 268, .Name, "The cube definition contains a summed measure [%1] for an expression that is not defined as a numeric data type.", "", "")
            Call AppendError(.Errors, "RALTAZA_SHARED_DATA_REG_NOT_EXISTS", .ErrOffset + 271, .Name, "The Raltaza Shared Data folder has not been specified. Please verify that Raltaza has been installed on this machine.", "", "")
            Call AppendError(.Errors, "RALTAZA_SHARED_DATA_FOLDER_NOT_EXISTS", .ErrOffset + 272, .Name, "The Raltaza Shared Data folder [%1] does not exist or is not accessable from this workstation.", "", "")
            Call AppendError(.Errors, "FREE_LICENSED_ASSIGNED", .ErrOffset + 273, .Name, "You cannot run Evdavia on this machine [%1] without obtaining a license as the free single license has already been assigned to another machine.", "", "")
            Call AppendError(.Errors, "CANNOT_DELETE_NON_LOCAL_LICENSE", .ErrOffset + 274, .Name, "You can only delete this license from the machine named [%1].", "", "")
            Call AppendError(.Errors, "ERROR_CONNECTING_TO_DB", .ErrOffset + 275, .Name, "An error occurred attempting to connect to the database. The error returned was:" & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "ERROR_VERIFYING_SYS_DB_VER", .ErrOffset + 276, .Name, "An error occurred attempting to verify the system version from the database. The error returned was:" & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "FOLDER_DOES_NOT_EXIST", .ErrOffset + 277, .Name, "The folder does not exist.", "", "")
            ' Two values: the file in %1 and the error text in %2, which is placed after a blank
            ' line.
            Call AppendError(.Errors, "ERR_COPYING_FILE", .ErrOffset + 278, .Name, "Error copying file %1." & vbNewLine & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "NO_SAAS_LIC", .ErrOffset + 279, .Name, "Your Evdavia installation is not licensed to allow use of the SAAS components. Please contact your VAR to rectify this.", "", "")
            Call AppendError(.Errors, "FREE_LICENSED_REQUIRES_NEW_EXE", .ErrOffset + 280, .Name, "This software can no longer run in Free Mode without obtaining software Updates. Please contact your reseller to obtain an updated version.", "", "")
            Call AppendError(.Errors, "UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_SHARED_FOLDER", .ErrOffset + 281, .Name, "An unexpected error occurred trying to check for the Raltaza Shared Data folder [%1]. The error was:" & vbNewLine & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "SQL_ID_CODE_PAR_EXPECTS_2_FIELDS", .ErrOffset + 282, .Name, "The Lookup for the Expression has been defined as a SQL Statement Code and Description Pair however the SQL statement does not return 2 columns to be used. Please modify the SQL statement or define the lookup as a SQL Statement Define Lookup.", "", "")
            Call AppendError(.Errors, "OPEN_XML_RENDERING_COMPONENT_PROBLEM", .ErrOffset + 283, .Name, "There is a problem with the %1. It is most likely that the components are not installed. If they are not please install them and try again." & vbNewLine & vbNewLine & "The error returned was: " & vbNewLine & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "NO_SQL_SERVER_OR_PERVASIVE_CONNECTIONS_DEFINED_FOR_DATE_DIM_TOOL", .ErrOffset + 284, .Name, "There are no Connections defined for SQL Server or Pervasive. The Date Dimension tool requires a SQL Server or Pervasive connection.", "", "")
            Call AppendError(.Errors, "CONTAINERS_NOT_OWNED_BY_EXPORTER", .ErrOffset + 285, .Name, "The report you are trying to export with protection uses a container(s) that was not created by your company and therefore cannot be exported with protection options.", "", "")
            Call AppendError(.Errors, "REPORT_OF_ID_DOES_NOT_EXIST", .ErrOffset + 286, .Name, "The report of Id [%1] does not exists in the MetaData set.", "", "")
            Call AppendError(.Errors, "NO_AUTOCONNECT_CONNECTION_EXISTS", .ErrOffset + 287, .Name, "No connection with AutoConnect was found", "", "")
            Call AppendError(.Errors, "NO_DOTNETFRAMEWORK_THAT_SUPPORTS_XMLRENDERING", .ErrOffset + 288, .Name, "No Microsoft .NET Framework 3.5 or later was found on your computer" & vbNewLine & vbNewLine & "You need Microsoft .NET Framework 3.5 or later installed on your computer to use the XML Rendering option", "", "")
            Call AppendError(.Errors, "CANT_INSTANTIATE_WAGEEASY_REG_OBJECT", .ErrOffset + 289, .Name, "An error occurred while trying to check whether " & Get_INTEGRATED_PRODUCT_NAME & " module is licensed. The file %1 is either not installed or not registered." & vbCrLf & vbCrLf & "Please rectify the problem and then try again." & vbCrLf & vbCrLf & "The error that occurred was :- " & vbCrLf & vbCrLf & "%2", "", "")
            Call AppendError(.Errors, "MANDATORY_FIELD_NOT_SPECIFIED", .ErrOffset + 290, .Name, "A value for the required property [%1] has not been specified.", "", "")
            Call AppendError(.Errors, "ETL_CONFIG_ERRORS", .ErrOffset + 291, .Name, "ETL Unit Compilation Error." & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "OLAP_MANAGER_PERMISSION_DENIED", .ErrOffset + 292, .Name, "You do not have permission to access the OLAP Manager. Please contact your administrator to grant you permission to access it.", "", "")
            Call AppendError(.Errors, "ETL_MANAGER_PERMISSION_DENIED", .ErrOffset + 293, .Name, "You do not have permission to access the ETL Manager. Please contact your administrator to grant you permission to access it.", "", "")
            Call AppendError(.Errors, "DOT_NET_VERSION_X_REQUIRED", .ErrOffset + 294, .Name, "The Microsoft .NET Framework version %1 or greater is required on this machine to use this feature.", "", "")
            Call AppendError(.Errors, "MANDATORY_PARAM_NOT_SUPPLIED", .ErrOffset + 295, .Name, "The parameter %1 is mandatory and a value for it must be supplied.", "", "")
            ' %1 appears twice and carries the maximum length both times. For example, a value of
            ' 50 reads "may not exceed 50 characters" and "a name of 50 characters or less".
            Call AppendError(.Errors, "MAX_ALLOWED_CUBE_DEF_NAME_EXCEEDED", .ErrOffset + 296, .Name, "The name used for a Cube File Definition may not exceed %1 characters in lenght. Please specify a name of %1 characters or less.", "", "")
            Call AppendError(.Errors, "ERROR_CACHING_DATA", .ErrOffset + 297, .Name, "An error occurred attempting to cache data to %1. The error was : - " & vbNewLine & vbNewLine & "%2", "", "")
            ' Has the same text as ALC_DATE_DIM_TABLE_DOES_NOT_EXIST but the number ErrOffset +
            ' 298, so the user sees identical wording while callers raising either key still get
            ' distinct numbers.
            Call AppendError(.Errors, "ALC_DATE_DIM_TABLE_II_DOES_NOT_EXIST", .ErrOffset + 298, .Name, "The Required Date Dimension Tablle [%1] does not exist.", "", "")
            Call AppendError(.Errors, "UNSUPPLIED_MANDATORY_SESSION_VARIABLE_COM", .ErrOffset + 299, .Name, "The Required System Variable %1 must be supplied through the SessionVariable property of the %2.Application object.", "", "")
            Call AppendError(.Errors, "UNSUPPLIED_MANDATORY_SESSION_VARIABLE_SHELL", .ErrOffset + 300, .Name, "The Required System Variable %1 must be supplied in the command line parameters to %2", "", "")
            ' Markers appear in the order %3, %1, %2, so callers must pass the values by marker
            ' number, not by where they appear in the sentence.
            Call AppendError(.Errors, "RALTAZA_UNAUTHORISED_MODE", .ErrOffset + 301, .Name, "You are trying to run %3 %1, but your license is for [%2]. You require a Report Manager license in order to run this function. Please contact your administrator to obtain a correct license.", "", "")
            Call AppendError(.Errors, "RALTAZA_ALL_LICENCES_ASSIGNED", .ErrOffset + 302, .Name, "All %1 licenses for [%2] are assigned to other users. Contact your system administrator, who can reassign a [%1] license to you.", "", "")
            Call AppendError(.Errors, "RALTAZA_ADMINTOOL_NOT_LICENSED", .ErrOffset + 303, .Name, "You require a license to use the Connector program with %1. Contact your business partner to purchase a license for Connector.", "", "")
            Call AppendError(.Errors, "RALTAZA_USER_BARRED", .ErrOffset + 304, .Name, "You have been barred for use by the Administrator.", "", "")
            Call AppendError(.Errors, "RALTAZA_OLAP_NOT_LICENSED", .ErrOffset + 305, .Name, "You require a license to use the %1 program with %2. Contact your business partner to purchase a license for %1.", "", "")
            ' Same number (ErrOffset + 305) and identical template as RALTAZA_OLAP_NOT_LICENSED
            ' above. %1 is the program and %2 the product it is used with, so the product wording
            ' comes entirely from the caller.
            Call AppendError(.Errors, "RALTAZA_REPORTMANAGER_NOT_LICENSED", .ErrOffset + 305, .Name, "You require a license to use the %1 program with %2. Contact your business partner to purchase a license for %1.", "", "")
            ' A third key with ErrOffset + 305 and the same wording as the two above it, so three
            ' separate license conditions share one number and one message and differ only by key.
            Call AppendError(.Errors, "RALTAZA_REPORTVIEWER_NOT_LICENSED", .ErrOffset + 305, .Name, "You require a license to use the %1 program with %2. Contact your business partner to purchase a license for %1.", "", "")
            Call AppendError(.Errors, "RALTAZA_A4WACTV_FILE_NOT_FOUND", .ErrOffset + 306, .Name, "a4wactv.exe not found in [%1]. This file is required for Sage Raltaza Intelligence licensing.", "", "")
            Call AppendError(.Errors, "UNION_REP_NO_DATA", .ErrOffset + 307, .Name, "No data returned Union Child report.", "", "")
            ' Four values: the license type (%1, used twice), the installed count (%2), the count
            ' already assigned (%3) and the installation name (%4). For example, 5 licenses with 5
            ' assigned gives %2 = 5 and %3 = 5. The vbNewLine joined by a continuation line splits
            ' the text into two lines.
            Call AppendError(.Errors, "RALTAZA_LICM_UNABLE_TO_SET_USERLICENCE_NONE_AVAIL", .ErrOffset + 308, .Name, "Unable to set license type %1 for user as none are available." & vbNewLine & _
                                    "This %4 installation has %2 %1 license(s) and %3 have been assigned to other users", "", "")
            Call AppendError(.Errors, "RALTAZA_LICENCE_EXPIRED_CURRUSER_NOT_FREEMODE_USER", .ErrOffset + 310, .Name, "Your license to use Sage Raltaza Intelligence has expired. Contact your business partner for further assistance.", "", "")
            Call AppendError(.Errors, "RALTAZA_USER_WORKSTATION_MISMATCH", .ErrOffset + 311, .Name, "Your user login is only permitted to use %1 from workstation [%2].", "", "")
            Call AppendError(.Errors, "NO_TENAT_CACHE_RECORDS", .ErrOffset + 312, .Name, "There are no cached connection records to use for consolidation.", "", "")
            Call AppendError(.Errors, "NO_DBS_SPECIFIED_FOR_TENANT_CONSOL_CONNECT", .ErrOffset + 313, .Name, "The report is connected to a connection that has the Consolidation option set on but the report does not have any database names specified in its Database Consolidation List property. Please select at least one database before using the report." & vbNewLine & vbNewLine & "Note that if the report is a Union Report then you must make sure that database names have been specified in the Database Consolidation List property of all Union Sub Reports used in the Union Report.", "", "")
            Call AppendError(.Errors, "NONE_OF_CATALOG_EXIST_IN_TENANT", .ErrOffset + 314, .Name, "None of the specified databases specified [%1] for the consolidation exist in the connection cache. Please make sure you have accessed all the databases listed at least once before using it in a consolidation.", "", "")
            Call AppendError(.Errors, "CONSOLIDATION_NOT_AVAILABLE_WITHOUT_ADMIN_LIC", .ErrOffset + 315, .Name, "You require a Connect license to run database consolidations with Sage Raltaza. Contact your business partner to purchase a license for Connect.", "", "")
            Call AppendError(.Errors, "CATALOG_DOES_NOT_EXIST_IN_TENANT", .ErrOffset + 316, .Name, "The specified databases [%1] for the consolidation does not exist in the connection cache. Please make sure you have accessed it at least once before using it in a consolidation.", "", "")
            Call AppendError(.Errors, "RALTAZA_PROGRAMS_REG_NOT_EXISTS", .ErrOffset + 317, .Name, "The Raltaza Programs folder has not been specified. Please verify that Raltaza has been installed on this machine.", "", "")
            Call AppendError(.Errors, "RALTAZA_PROGRAMS_FOLDER_NOT_EXISTS", .ErrOffset + 318, .Name, "The Raltaza Programs folder [%1] does not exist or is not accessable from this workstation.", "", "")
            Call AppendError(.Errors, "UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_PROGRAMS_FOLDER", .ErrOffset + 319, .Name, "An unexpected error occurred trying to check for the Raltaza Programs folder [%1]. The error was:" & vbNewLine & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "UNEXPECTED_ERROR_CHECKING_FOR_RALTAZA_BX_FOLDER", .ErrOffset + 320, .Name, "An unexpected error occurred trying to check for the Raltaza Intelligence folder [%1]. The error was:" & vbNewLine & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "RALTAZA_SIGNON_CANCELLED_OR_FAILED", .ErrOffset + 321, .Name, "The Sage Raltaza Signon was either cancelled or failed.", "", "")
            Call AppendError(.Errors, "RALTAZA_SECURITY_RESOURCE_NOT_AUTHORISED", .ErrOffset + 322, .Name, "You are not authorised to use this module. Please contact your administrator.", "", "")
            Call AppendError(.Errors, "CUBE_FAILED_NO_ERROR_AVAILABLE", .ErrOffset + 323, .Name, "The cube failed to generate with no error. On parsing the container no error occurred.", "", "")
            Call AppendError(.Errors, "CUBE_FAILED_BUT_NO_CONTAINER_ERROR", .ErrOffset + 324, .Name, "The cube failed to generate. No problems were found with the underlying container. The error that was returned while attempting to generate the cube was :- " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "NO_DATA_FOR_CUBE_MEASURES", .ErrOffset + 325, .Name, "The underlying Data Container for the Cube Definition returned data to populate the cube measures with. This can occur when the underlying Container for the Cube returns rows but with no data for the measures. This is usually a result of a left join that brings back no measure rows.", "", "")
            Call AppendError(.Errors, "FUNCTION_DISABLED_BY_CONFIG", .ErrOffset + 326, .Name, "This function has been disabled by your administrator.", "", "")
            Call AppendError(.Errors, "MAX_CONFIGURED_DIMENSION_COUNT_EXCEEDED", .ErrOffset + 327, .Name, "Your administrator has configured a maximum of %1 dimensions per cube.", "", "")
            ' %1 is the rejected value, %3 the parameter and %2 a sample of the regional date
            ' format, shown on its own line below the fixed dd mmm yyyy pattern. The markers
            ' appear in the order 1, 3, 2.
            Call AppendError(.Errors, "INVALID_INPUT_DATE", .ErrOffset + 328, .Name, "The value [%1] specified for the parameter [%3] is not a valid value for a date." & vbCrLf & vbCrLf & "Please enter a valid date value in the format:" & vbCrLf & "dd mmm yyyy" & vbNewLine & vbNewLine & "Or please enter in the format of your regional date settings:" & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "MISSING_INTEGRATION_ASSEMBLY", .ErrOffset + 329, .Name, "The Integration assembly file [%1] specified in [%2] is missing.", "", "")
            Call AppendError(.Errors, "INTEGRATION_ERROR", .ErrOffset + 330, .Name, "An error occurred while initialising Integration components. The error was: " & vbNewLine & vbNewLine & "%1" & vbNewLine & vbNewLine & "The integrator assembly is:-" & vbNewLine & "%2", "", "")
            ' Each doubled quote inside the literal becomes one quote character, so the stored
            ' text shows "Loader" and "[Main]" in quotes. %1 is the file that is missing.
            Call AppendError(.Errors, "INT_LOADER_INI_FILE_NOT_EXIST", .ErrOffset + 331, .Name, "The required file %1 is missing. Please make sure the INI file exists and specifies an integration DLL name in the setting ""Loader"" under the section ""[Main]"" ", "", "")
            Call AppendError(.Errors, "INT_LOADER_NOT_SPECIFIED_IN_INI", .ErrOffset + 332, .Name, "The file %1 is missing entires for the integration DLL in the setting ""Loader"" under the section ""[Main]"" ", "", "")
            ' The text asks for a value of the form NameSpace.Class and gives a sample. %1 is the
            ' INI file that lacks the LoaderClass setting.
            Call AppendError(.Errors, "INT_LOADER_CLASS_NOT_SPECIFIED_IN_INI", .ErrOffset + 333, .Name, "The file %1 is missing entires for the integration Class name for the Class within the DLL that is used for the integration. The setting ""LoaderClass"" under the section ""[Main]"" should contain an entry for this in the form NameSpace.Class e.g. MyAccountSystem.BIIntegrator", "", "")
            Call AppendError(.Errors, "COULD_NOT_LOAD_CUSTOM_INTEGRATOR", .ErrOffset + 334, .Name, "Could not load the custom integration component %1 from the file %2 that is specified in LOAD.INI. The error that occurred was: - " & vbNewLine & vbNewLine & "%3", "", "")
            Call AppendError(.Errors, "METABASE_UPDATE_LOAD_ERROR", .ErrOffset + 335, .Name, "An error occurred attempting to load Metabase Updates from assembly Evdavia.NET.Metabase.dll. The error that occurred was: - " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "NO_ODBC_DRIVERS_CONTAINING", .ErrOffset + 336, .Name, "No Drivers are installed that match the pattern [%1]", "", "")
            Call AppendError(.Errors, "COM_INTEROP_BRIDGE_LOAD_ERROR", .ErrOffset + 337, .Name, "COM Interop Bridge Component could not be loaded. The error returned was:- " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "LOGON_USER_NOT_SUPPLIED", .ErrOffset + 338, .Name, "@LOGON_USER@ not supplied", "", "")
            Call AppendError(.Errors, "RESOURCESTRINGS_LOAD_ERROR", .ErrOffset + 339, .Name, "An error occurred attempting to load Resource strings. The error that occurred was: - " & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "LOGON_USER_MISSING", .ErrOffset + 340, .Name, "No application logon user name was supplied (-I command line parameter).", "", "")
            Call AppendError(.Errors, "INVALID_MB_VERSION", .ErrOffset + 341, .Name, "Invalid Metabase version.", "", "")
            Call AppendError(.Errors, "SPLASH_LOAD_ERROR", .ErrOffset + 342, .Name, "A non-critical error occurred attempting to load the application splash screen. The error is shown below:-" & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "COMPONENT_NOT_INSTALLED", .ErrOffset + 343, .Name, "The %1 Component is required by this report and is not installed on this workstation. Please install it before running this report.", "", "")
            ' %1 is the days reported as left and %2 the real length of the trial. The condition
            ' the text describes is %1 greater than %2, for example 45 against 30.
            Call AppendError(.Errors, "TRIAL_DAYS_LEFT_GREATERTHAN_ACTUAL_TRIAL_PERIOD", .ErrOffset + 344, .Name, "The trial period has been invalidated. It is reporting that there are more days left (%1) in the trial period than the actual length of the trial period (%2).", "", "")
            Call AppendError(.Errors, "REQUEST_EXPECTS_PARAMETERS", .ErrOffset + 345, .Name, "The Request references a Report that expects parameters but none were logged with the Request entry.", "", "")
            Call AppendError(.Errors, "LOGON_FAILED_FOR_USER", .ErrOffset + 346, .Name, "Logon Failed for user [%1]. Please make sure the user exists in Security Manager, has been assigned to a Role and that the supplied password is correct.", "", "")
            Call AppendError(.Errors, "LOGON_FAILED_FOR_USER_WITH_AUTO_GET", .ErrOffset + 347, .Name, "Logon Failed for user [%1]. Please make sure the user exists and has been assigned to a Role.", "", "")
            Call AppendError(.Errors, "MISSING_CONTAINER_FIELDS_IN_REPORT", .ErrOffset + 348, .Name, "The specified Display field(s) [%1] do not exist in the Data Container.", "", "")
            ' The template is an empty string with no markers, so this entry gives a key and
            ' number but no message text of its own.
            Call AppendError(.Errors, "INTEG_BRIDGE_REQUESTED_ABORT_OP", .ErrOffset + 349, .Name, "", "", "")
            Call AppendError(.Errors, "NOT_LICENSED_FOR_MODULE", .ErrOffset + 350, .Name, "You are not licensed to use this module.", "", "")
            Call AppendError(.Errors, "BICORE_ALL_LICENCES_ASSIGNED", .ErrOffset + 351, .Name, "All %1 licenses are assigned to other users. Contact your system administrator.", "", "")
            Call AppendError(.Errors, "UNIVERSAL_QUERY_ENGINE_USER_CANCELLED", .ErrOffset + 352, .Name, "Universal Query Engine operation cancelled.", "", "")
            ' Five values, each in its own paragraph after the introductory text: table (%1),
            ' error (%2), server (%3), database (%4) and login (%5). The next entry drops the last
            ' three and keeps only the table and error.
            Call AppendError(.Errors, "PROBLEM_ACCESSING_LICENSING_TABLE", .ErrOffset + 353, .Name, "Problem accessing the table %1. Please make sure you have sufficient permissions to access this table. The error was: " & vbNewLine & vbNewLine & "%2" & vbNewLine & vbNewLine & "Server: %3" & vbNewLine & vbNewLine & "Database: %4" & vbNewLine & vbNewLine & "Login: %5", "", "")
            Call AppendError(.Errors, "PROBLEM_ACCESSING_LICENSING_TABLE_NOT_USING_CACHE", .ErrOffset + 354, .Name, "Problem accessing the table %1. Please make sure you have sufficient permissions to access this table. The error was: " & vbNewLine & vbNewLine & "%2", "", "")
            Call AppendError(.Errors, "TEMPLATES_FOLDER_ALREADY_EXISTS", .ErrOffset + 355, .Name, "A Templates folder already exists in this folder and cannot be overwritten." & vbNewLine & vbNewLine & "%1", "", "")
            Call AppendError(.Errors, "DECRYPT_FAIL_BICORE", .ErrOffset + 356, .Name, "The %2 Check failed. It is possible that %1 has not been correctly %3 or this workstation is still using an old license (Dongle) file. Please contact Customer Support.", "", "")
            Call AppendError(.Errors, "REQUEST_SERVER_NOT_LICENSED", .ErrOffset + 357, .Name, "The Request Server module is not licensed. A request server license is required to run reports with the Web Components.", "", "")
            ' %1 is the workbook's sheet count and %2 the sheet number a sub-report targets. For
            ' example, a workbook with 2 sheets and a sub-report set to sheet 3 leads to this
            ' message.
            Call AppendError(.Errors, "LINKING_REPORT_TO_BOOK_WITH_LESS_SHEETS", .ErrOffset + 358, .Name, "The report union you are attempting to link this workbook to has %1 Worksheets while one of the sub-reports has sheet %2 specified for output. Please make sure the Workbook has the correct number of worksheets to match that specified by the sub-reports.", "", "")
            Call AppendError(.Errors, "OLD_VERSION_OF_JOIN_TOOL_INSTALLED", .ErrOffset + 359, .Name, "An old incompatable version of GALVALIO.DLL is installed.", "", "")
            Call AppendError(.Errors, "BLANK_JOIN_CONTAINER_SOURCE", .ErrOffset + 360, .Name, "No SQL Join has been defined for this container. Please correct this before adding expressions.", "", "")
            Call AppendError(.Errors, "TRIAL_FEATURE_EXPIRED", .ErrOffset + 361, .Name, "The feature [%1] trial period has expired. Please contact your product Business Partner.", "", "")
            Call AppendError(.Errors, "OBVOLOR_6_8_360_REQUIRED", .ErrOffset + 362, .Name, "Version 6.8.0.360 of OBVOLOR.DLL is required to use special Export Features for Report Typing and Versioning.", "", "")
            Call AppendError(.Errors, "INVALID_CONNECTION_ID", .ErrOffset + 363, .Name, "The connection of ID [%1] specified for the report's container does not exist.", "", "")
            Call AppendError(.Errors, "REPORT_DOES_NOT_EXIST", .ErrOffset + 364, .Name, "The Report of ID [%1] does not exist. It may have been deleted.", "", "")
            Call AppendError(.Errors, "INTEGRATION_KEY_NOT_ALLOWED_TO_OVERRIDE_LICENSING", .ErrOffset + 365, .Name, "You are not authorised to and your OEM Integration Key does not allow you to override default Licensing and Registration (Serialization) mechanisms. Please do not attempt to override these mechanisms within your Integration Bridging Component.", "", "")
            Call AppendError(.Errors, "PASTEL_GENIE_NOT_INSTALLED", .ErrOffset + 366, .Name, "The Pastel Excel Genie Component is required by this report and is not installed on this workstation. Please install the Pastel Excel Genie from the Products option on your Pastel DVD.", "", "")
            ' Separate from the next entry: this one is for an isolation level that is not
            ' recognised at all, the next for a known level the driver or provider does not
            ' support. %1 names the level in both.
            Call AppendError(.Errors, "REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED_BY_EVDAVIA", .ErrOffset + 367, .Name, "The requested isolation level (%1) is not known.", "", "")
            Call AppendError(.Errors, "REQUESTED_ISOLATION_LEVEL_NOT_SUPPOERTED", .ErrOffset + 368, .Name, "The requested isolation level (%1) is not supported by this driver or provider.", "", "")
            Call AppendError(.Errors, "BICORE_CONSOLIDATION_NOT_AVAILABLE_WITHOUT_ADMIN_LIC", .ErrOffset + 369, .Name, "You require a %1 license to run database consolidations with %2. Contact your business partner to purchase a license for %1.", "", "")
            ' %1 is the value entered and %2 the parameter whose lookup list lacks it.
            Call AppendError(.Errors, "PARAM_VALUE_NOT_IN_LOOKUP_LIST", .ErrOffset + 370, .Name, "The value [%1] specified for the parameter [%2] does not exist in the list of Lookup Values. Please specify a valid value.", "", "")
            Call AppendError(.Errors, "BRIDGE_COMPONENT_LOAD_ERROR", .ErrOffset + 371, .Name, "Configuration Bridge Component threw an error or could not be loaded. The error returned was:- " & vbNewLine & vbNewLine & "%1", "", "")
            ' Uses ErrOffset + 160, the number already given to the earlier integrated-module
            ' evaluation-expired entry, so both keys share one number. The wording differs only in
            ' whom the user is told to contact.
            Call AppendError(.Errors, "INTEGRATED_EVAL_LICENSE_EXPIRED", .ErrOffset + 160, .Name, "The evaluation period for the " & Get_INTEGRATED_PRODUCT_NAME & " module has expired." & vbCrLf & vbCrLf & "To purchase " & Get_INTEGRATED_PRODUCT_NAME & " please contact your reseller.", "", "")
        End With
    End Sub

End Class
