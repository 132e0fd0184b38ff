Imports CorLib


Partial Friend Class CGlobals

    'this element contains the data dictionary object model. It provides a collection based interface to the
    'data stored in the connection string pointed to by CON_STR_MDD. It allows you to run SQL directly against
    'the metabase and return records back as collections. It also contains collections of Evdavia Classes that
    'are used throughout Evdavia


    Private Sub BuildYesNoQuestionsCollection()

        'this sub should be used to provide the component text for all yes/no questions within Evdavia.
        'the original question should be in the DEFAULT project code in upper case. Corresponding translations
        'just indicate the original string code. This allows the system to retrieve question from an .TEF code
        'file and provides a common interface for developer's world wide when adding additional questions into
        'the code.

        'NO_CONTAINER
        Call AppendYesNoQuest(oModule, "No Source Data Container has been specified for this report. A Data Container must be specified" & _
                                       " before you can perform the selected action. Would you like to select one now?", "NO_CONTAINER")

        'RETRY_SPECIFY_CONTAINER
        Call AppendYesNoQuest(oModule, "A %1 cannot be created without specifying a Source Data Container. " & _
                                       "Would you like to choose one and create the %1? ", "RETRY_SPECIFY_CONTAINER")

        'RETRY_SPECIFY_DISPLAY
        Call AppendYesNoQuest(oModule, "A Report cannot be created without specifying at least one Display Field. " & _
                                       "Would you like to choose Display Fields and create the report? ", "RETRY_SPECIFY_DISPLAY")

        'RETRY_SPECIFY_UNION_REPS
        Call AppendYesNoQuest(oModule, "A Union Report cannot be created without specifying at least one Child Report. " & _
                                       "Would you like to choose child reports and create the report? ", "RETRY_SPECIFY_UNION_REPS")

        'Template error
        'EDIT_TEMPLATE
        Call AppendYesNoQuest(oModule, "Designing a report means changing the Excel template that is used for the report. This function will open the template. " & _
                                       "You may then change the template and then save it. Would you like to open the template for changes now?", "EDIT_TEMPLATE")

        'CONFIRM_DELETE
        Call AppendYesNoQuest(oModule, "Are you sure you want to delete the %1 [%2]?", "CONFIRM_DELETE")

        'CONFIRM_DELETE_MULTIPLE
        Call AppendYesNoQuest(oModule, "Are you sure you want to delete the selected %1(s)?", "CONFIRM_DELETE_MULTIPLE")

        'NO_TEMPLATE_SELECTED
        Call AppendYesNoQuest(oModule, "You have not selected a template. The report was previously using the template [%1]. " & _
                                       "Would you like to clear the currently assigned template for this report so that the report does not use any template in the future?", _
                                       "NO_TEMPLATE_SELECTED")

        'APPLY_UPDATE
        Call AppendYesNoQuest(oModule, "Are you sure you want to apply the update file to the Evdavia MetaBase? The file is: -" & vbCrLf & vbCrLf & "%1", _
                                        "APPLY_UPDATE")

        'OVERWRITE_template
        Call AppendYesNoQuest(oModule, "The template file [%1] already exists. Would you like to replace this file?", "OVERWRITE_TEMPLATE")

        'UNASSIGN_TEMPLATE
        Call AppendYesNoQuest(oModule, "Are you sure you want to unlink the template [%2] from the  report [%1]?", _
                                        "UNASSIGN_TEMPLATE")

        'CONFIRM_PARAM_SHEET
        Call AppendYesNoQuest(oModule, "This report has the Option to Place Parameters on the Second Worksheet set. This requires that " & _
                                       "the contents of the Second Sheet of WorkBook [%1] be cleared first. Is this okay?", _
                                       "CONFIRM_PARAM_SHEET")

        'NO_COMPANY
        Call AppendYesNoQuest(oModule, "Your Company has not been created in Evdavia for serialization. Would you like to create your company record now?", "NO_COMPANY")

        'SPECIFY_LIBPATH
        Call AppendYesNoQuest(oModule, "Evdavia must be assigned a dedicated area for its client library files. This area has not been specified yet on this workstation. " & _
                                       "By default Evdavia will create the area on [%1]. You may specify another area however it is recommended that you use the default setting. " & _
                                       " Would you like to allow Evdavia to use the default area?", "SPECIFY_LIBPATH")

        'ASK_SHUT_CLIENT_4_UPDATE
        Call AppendYesNoQuest(oModule, "Evdavia must be shut down while running the update. Would you like Evdavia to shutdown now and run the update tool?", "ASK_SHUT_CLIENT_4_UPDATE")

        'REVIEW_UPDATES
        Call AppendYesNoQuest(oModule, "The Update tool will update outdated Software Library files on your workstation. It will attempt to automatically detect the components that require update. " & _
                                       "If you choose to Auto Run the updates then the detected libraries will be automatically updated." & vbCrLf & vbCrLf & "You may however choose to review the steps first and then run them manually." & _
                                       vbCrLf & vbCrLf & "Would you like to review the steps first?", "REVIEW_UPDATES")

        'CACHE_FOR_SESSION
        Call AppendYesNoQuest(oModule, "Evdavia can remember (cache) this selection and use it for the remainder of your session. Do you want this selection to be reused for the session?", "CACHE_FOR_SESSION")

        'DEL_ALX_FILE
        Call AppendYesNoQuest(oModule, "Would you like to delete the download import file [%1]. If you successfully imported it then it is no longer required.", "DEL_ALX_FILE")

        'UNASSIGN_OUTPUT_TO
        Call AppendYesNoQuest(oModule, "You did not specify an output file for the report. The output file is currently [%1]. Would you like to continue to use this output file. " & _
                                       "Press yes to continue using this file. Press no to have no output file for the report.", "UNASSIGN_OUTPUT_TO")

        'ATTEMPT_CORE_UPDATE
        Call AppendYesNoQuest(oModule, "%1 needs to be updated in your Server folder. " & _
                                       "It is recommended that you allow Evdavia to attempt to update %1 now. " & _
                                       "If these file(s) are being accessed by other users or applications are using these files then the update will fail and " & _
                                       "you will have to manually copy these from your UpdateRepository folder into your Server folder. " & _
                                       vbCrLf & vbCrLf & "Would you like to attempt to replace %1 now? " & _
                                       "Evdavia will have to shut down to attempt the update.", "ATTEMPT_CORE_UPDATE")

        'KILL_REP_CONFIRM
        Call AppendYesNoQuest(oModule, "Are you sure you want to Terminate the running report process [%1].", "KILL_REP_CONFIRM")

        'RUN_SCHEDULED_UPDATE
        Call AppendYesNoQuest(oModule, "Your Administrator has scheduled an update for this workstation. You must run this update before you will be allowed access to Evdavia. Would you like to run the update now?", "RUN_SCHEDULED_UPDATE")

        'CONFIRM_FORCE_ALL_CLI_UPADTES
        Call AppendYesNoQuest(oModule, "Are you sure you want to force all Evdavia client workstations to run a software update at next launch.", "CONFIRM_FORCE_ALL_CLI_UPADTES")

        'CONFIRM_FORCE_SINGLE_CLI_UPADTES
        Call AppendYesNoQuest(oModule, "Are you sure you want to force the Evdavia client workstation [%1] to run a software update at next launch.", "CONFIRM_FORCE_SINGLE_CLI_UPADTES")

        'CHANGE_MODEL_TO_JOIN
        Call AppendYesNoQuest(oModule, "IMPORTANT: You have chosen to change the container type for the container [%1] from a %2 to a %3. The graphical join information will be translated into raw SQL and you will no longer be able to use the graphical join tool to modify this container if you do this. Are you sure you want to do this?", "CHANGE_MODEL_TO_JOIN")

        'CHANGE_JOIN_TO_MODEL
        Call AppendYesNoQuest(oModule, "IMPORTANT: You have chosen to change the container type for the container [%1] from a %2 to a %3. You will lose the original source container information if you do this. Are you sure you want to do this?", "CHANGE_JOIN_TO_MODEL")

        'CHANGE_MODEL_TO_TABLE_OR_VIEW
        Call AppendYesNoQuest(oModule, "IMPORTANT: You have chosen to change the container type for the container [%1] from a %2 to a %3. The conversion will result in the loss of the source container information and you will have to enter it manually afterwards. Are you sure you want to do this?", "CHANGE_MODEL_TO_TABLE_OR_VIEW")

        'KILL_LOG_FILE
        Call AppendYesNoQuest(oModule, "Are you sure you want to delete the log file [%1].", "KILL_LOG_FILE")

        'SCRUB_TEMPLATE
        Call AppendYesNoQuest(oModule, "Cleaning up a template files Pivot Fields will open your template and remove all currently unused Pivot Field pivot items. Are you sure you want to do this.", "SCRUB_TEMPLATE")

        'AUTOSAVE_SCRUBBED_TEMPLATE
        Call AppendYesNoQuest(oModule, "Cleaning up the template files Pivot Fields is complete. Would you like Evdavia to automatically save these changes to your template and close the template. " & _
                                       "To do this choose Yes. If you choose no then you can review the open template and save changes and close it down manually from within Excel. To review it in Excel choose No.", "AUTOSAVE_SCRUBBED_TEMPLATE")

        'SWITCH_OFF_PIVOT_CACHE_ONLY
        Call AppendYesNoQuest(oModule, "To remove unused Pivot Items from the Pivot Table(s) you can either switch the Pivot Cache(s) to not show items for missing records or you can let Evdavia attempt to delete all Pivot Items. " & _
                                       "The first option is fast but requires that the Pivot Table option 'Save Data with Table' to be switched off and will cause any manual groupings in the pivot table to be lost. " & _
                                       "The second option will attempt to remove each Pivot Item for the Pivot Fields you select one by one and can be very time consuming, but should be used if you have created manual groupings in your Pivot Table(s). " & _
                                       "You should not clear Pivot Fields that are used for Pivot Groupings or have been used in Pivot Groupings. " & _
                                       "Would you like to use the Pivot Cache Option?", "SWITCH_OFF_PIVOT_CACHE_ONLY")

        'LAUNCH_ADMIN_TOOL_WITH_SEEKER
        Call AppendYesNoQuest(oModule, "This will launch a new instance of " & GetSolutionAdminToolTHEDesc() & ". You should close down all other open instances of " & GetSolutionAdminToolTHEDesc() & _
                                       " first. Would you like to continue?", "LAUNCH_ADMIN_TOOL_WITH_SEEKER")

        'REGISTER_ACTIVEX_SERVER
        Call AppendYesNoQuest(oModule, "The Evdavia ActiveX Services are not registered on this machine. Would you like to allow Evdavia to attempt registration now (recommended)?", _
                                   "REGISTER_ACTIVEX_SERVER")

        'REPORT_USED_IN_UNIONS
        Call AppendYesNoQuest(oModule, "The report is being used as a child report in in one or more union reports. If you delete it the union report(s) will no longer work?" & vbNewLine & vbNewLine _
                                     & "Are you sure you want to delete it?", "REPORT_USED_IN_UNIONS")

        'REPORT_USED_IN_SUB_QUERY
        Call AppendYesNoQuest(oModule, "The report is being used in in one or more sub queries. If you delete it the report(s) that are using it will no longer work?" & vbNewLine & vbNewLine _
                                     & "Are you sure you want to delete it?", "REPORT_USED_IN_SUB_QUERY")

        'PURGE_INSTANCE_HISTORY
        Call AppendYesNoQuest(oModule, "You have chosen to permanently delete the instance history for this report." & vbNewLine & vbNewLine _
                                     & "Are you sure you want to delete it?", "PURGE_INSTANCE_HISTORY")

        'CREATE_PVS_PB_NAME
        Call AppendYesNoQuest(oModule, "No Database Names can be located on the Workstation %1 with the DAT file path %2." & vbNewLine & vbNewLine _
                                     & "Would you like to attempt to create it now?", "CREATE_PVS_PB_NAME")

        'RETRY_SPECIFY_CUB_FILE
        Call AppendYesNoQuest(oModule, "A Cube Report cannot be created without specifying a Cube File. " & _
                                       "Would you like to choose one and create the report? ", "RETRY_SPECIFY_CUB_FILE")

        'RETRY_SPECIFY_CATALOG
        Call AppendYesNoQuest(oModule, "A Cube Report cannot be created without specifying a Catalog. " & _
                                       "Would you like to choose one and create the report? ", "RETRY_SPECIFY_CATALOG")

        'RETRY_SPECIFY_CUBE
        Call AppendYesNoQuest(oModule, "A Cube Report cannot be created without specifying a Cube. " & _
                                       "Would you like to choose one and create the report? ", "RETRY_SPECIFY_CUBE")

        'OVERWRITE_CUBE
        Call AppendYesNoQuest(oModule, "The cube file [%1] already exists. Would you like to replace this file?", "OVERWRITE_CUBE")

        'METADATA_PATH_NOT_SELECTED
        Call AppendYesNoQuest(oModule, "You have not selected a folder to install the MetaData to and cannot continue.  Would you like to choose a folder?", "METADATA_PATH_NOT_SELECTED")

        'RETRY_SPECIFY_METADATA_INSTALL_PATH
        Call AppendYesNoQuest(oModule, "A MetaData Set already exists in this folder and cannot be overwritten. " & _
                                       "Would you like to choose another folder? ", "RETRY_SPECIFY_METADATA_INSTALL_PATH")

        'RETRY_SELECT_METADATA_PATH
        Call AppendYesNoQuest(oModule, "The MetaData does not exist in this folder. " & _
                                       "Would you like to choose another folder? ", "RETRY_SELECT_METADATA_PATH")

        'METADATA_SWITCH
        Call AppendYesNoQuest(oModule, "You are about to switch MetaData and you will be prompted to connect to a new/existing MetaData set. " & _
                                       " Do you wish to continue?", "METADATA_SWITCH")

        'BACKUP_EVDAVIA_SHUTDOWN
        Call AppendYesNoQuest(oModule, "To Backup your MetaData and Templates Evdavia must shut down. Do you wish to continue?", "BACKUP_EVDAVIA_SHUTDOWN")

        'COMPACT_EVDAVIA_SHUTDOWN
        Call AppendYesNoQuest(oModule, "To compact your MetaData Evdavia must shut down. Do you wish to continue?", "COMPACT_EVDAVIA_SHUTDOWN")

        'CREATE_INSTANCES_FOLDER
        Call AppendYesNoQuest(oModule, "The report instance folder [%1] does not exist." & vbCrLf & vbCrLf & _
                                       "Would you like to create the folder now?", "CREATE_INSTANCES_FOLDER")

        'CREATE_AUDIT_FOLDER
        Call AppendYesNoQuest(oModule, "The report instance audit folder [%1] does not exist." & vbCrLf & vbCrLf & _
                                       "Would you like to create the folder now?", "CREATE_AUDIT_FOLDER")

        'CUBE_FILE_PATH_NOT_SELECTED
        Call AppendYesNoQuest(oModule, "You have not selected a folder to install local Cube files to and cannot continue.  Would you like to choose a folder?", "CUBE_FILE_PATH_NOT_SELECTED")

        'AUTO_CHOOSE_PASS_THROUGH_VARS
        Call AppendYesNoQuest(oModule, "The container that you are accessing contains Pass Through Varaibles. Values can be automatically selected for you while working with containers in " & GetSolutionAdminToolTHEDesc() & "." & vbCrLf & vbCrLf & " " & _
                                       "Would you like to work in this mode? This will apply for the remainder of your session in " & GetSolutionAdminToolTHEDesc() & ".", "AUTO_CHOOSE_PASS_THROUGH_VARS")

        'TRANSOFT_ALREADY_INSTALLED_SO_PROMPTY
        Call AppendYesNoQuest(oModule, "The %1 drivers are installed on this machine." & vbCrLf & vbCrLf & _
                                        "Continuing with the installation of %2 could cause problems with %1. These drivers may be being used by other applications." & vbCrLf & vbCrLf & _
                                        "Would you like to continue installing %2?", "TRANSOFT_ALREADY_INSTALLED_SO_PROMPTY")

        'ASK_SHUT_CLIENT_4_LICENSE_MAN
        Call AppendYesNoQuest(oModule, "Evdavia must be shut down to run the License Manager. Would you like Evdavia to shutdown now and run the License Manager?", "ASK_SHUT_CLIENT_4_LICENSE_MAN")

        'CUBE_FAIL_EXPRESSION_USER_CHECK
        Call AppendYesNoQuest(oModule, "An error occurred attempting to generate the cube. It is possible that the underlying data Container is problematic. Would you like to test all the Container's Expressions now?", "CUBE_FAIL_EXPRESSION_USER_CHECK")

        'ASK_SAVE_OBJ_CHANGES
        Call AppendYesNoQuest(oModule, "You have made changes to the properties of this object. Would you like to save these changes?", "ASK_SAVE_OBJ_CHANGES")

        'ASK_RUN_REPLACEMENT
        Call AppendYesNoQuest(oModule, "Are you sure you would like to run the replacement?", "ASK_RUN_REPLACEMENT")

    End Sub

    ''' <summary>
    ''' Registers the informational (non-question) texts by passing each default English text and
    ''' its upper-case code to AppendMessage. It uses the same module, text, code argument order as
    ''' BuildYesNoQuestionsCollection does with AppendYesNoQuest, and the same oModule, so both sets
    ''' fill whichever module oModule holds when each builder is called. Each code matches the
    ''' comment above its call, and new entries should keep that pairing. Texts holding %1 are
    ''' stored with the marker intact, for example MAKE_SELECTION as 'Please select a %1.'; no
    ''' substitution happens here. Unlike the question builder, this method is Public.
    ''' </summary>
    Public Sub BuildMessageCollection()

        'this sub should be used to provide the component text for all messages solely used by " & GetSolutionAdminToolHTMLDesc() & " 
        'in addition to questions. That is, the messages are simply informative messages rather then questions. As for questions
        'the original question should be in the DEFAULT project code In upper case. Corresponding translations
        'just indicate the original String code. This allows the System to retrieve question from an .TEF code
        'file and provides a common interface for developer's world wide when adding additional messages into
        'the code.

        '*************************************************************
        'IMPORTANT
        'Insert same statement in BuildMessageCollection (for non-admin messages)
        '*************************************************************

        '--------------------
        'add additional messages below here
        '--------------------   

        ' SELECT_SOURCE
        Call AppendMessage(oModule, "You must specify where the data for the report will come from. You do this by selecting a Source Data Container.", "SELECT_SOURCE")

        'NO_TEMPLATE
        Call AppendMessage(oModule, "There is no template assigned to this report. You must first assign a template before you can perform this function.", "NO_TEMPLATE")

        'NO_LOOKUP
        Call AppendMessage(oModule, "The Lookup retrieval returned no data.", "NO_LOOKUP")

        'NO_DATA
        Call AppendMessage(oModule, "There is no data for this report.", "NO_DATA")

        'NO_PIVOT_TABLES
        Call AppendMessage(oModule, "There are no Pivot Tables in the template for the selected report.", "NO_PIVOT_TABLES")

        'CREATE_TEMPLATE_SUCCESS
        Call AppendMessage(oModule, "The template was created successfully and linked to the report.", "CREATE_TEMPLATE_SUCCESS")

        'GENERATE_CUBE_SUCCESS
        Call AppendMessage(oModule, "The cube was generated successfully.", "GENERATE_CUBE_SUCCESS")

        'CREATE_CUBE_CONTAINER_FAIL
        Call AppendMessage(oModule, "A container for the generated local cube file was not created.", "CREATE_CUBE_CONTAINER_FAIL")

        'CUBE_FILE_CREATE_FOLDER_PERMISSION_ERROR
        Call AppendMessage(oModule, "You do not have sufficient privileges to create a folder in [%1]. Please ensure you have read/write access to this folder or select a different folder.", "CUBE_FILE_CREATE_FOLDER_PERMISSION_ERROR")

        'MAKE_SELECTION
        Call AppendMessage(oModule, "Please select a %1." , "MAKE_SELECTION")

    End Sub

End Class
