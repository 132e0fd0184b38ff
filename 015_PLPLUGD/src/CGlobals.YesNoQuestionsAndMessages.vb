' Fills two keyed text tables, one of yes/no questions and one of plain messages, where each entry
' pairs a display text with an upper-case key. BuildYesNoQuestionsCollection hands 54 question
' texts to AppendYesNoQuest, and BuildMessageCollection hands 10 message texts to AppendMessage.
' Both pass the shared oModule as the first argument, then the text, then the key. Texts hold
' numbered markers %1 to %3 that nothing in this file replaces, and pairs of vbNewLine put a blank
' line between paragraphs. No key repeats within or across the two lists, so each key picks out
' exactly one text.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic


Partial Friend Class CGlobals

    ''' <summary>
    ''' Private, so only code inside CGlobals, in any of its partial parts, can run it. Every call
    ''' keeps the argument order module, text, key; swapping text and key would register a key under
    ''' a sentence. The key strings must be matched exactly as spelled here by whatever looks them
    ''' up, including their abbreviations.
    ''' </summary>
    Private Sub BuildYesNoQuestionsCollection()
        ' This text has no markers, while the next one uses %1 twice for the kind of object being
        ' built. If %1 were replaced by "Report", it would read "A Report cannot be created ...
        ' and create the Report?"
        Call AppendYesNoQuest(oModule, "No Source Data Container has been specified for this report. A Data Container must be specified before you can perform the selected action. Would you like to select one now?", "NO_CONTAINER")
        Call AppendYesNoQuest(oModule, "A %1 cannot be created without specifying a Source Data Container. Would you like to choose one and create the %1? ", "RETRY_SPECIFY_CONTAINER")
        Call AppendYesNoQuest(oModule, "A Report cannot be created without specifying at least one Display Field. Would you like to choose Display Fields and create the report? ", "RETRY_SPECIFY_DISPLAY")
        Call AppendYesNoQuest(oModule, "A Union Report cannot be created without specifying at least one Child Report. Would you like to choose child reports and create the report? ", "RETRY_SPECIFY_UNION_REPS")
        Call AppendYesNoQuest(oModule, "Designing a report means changing the Excel template that is used for the report. This function will open the template. You may then change the template and then save it. Would you like to open the template for changes now?", "EDIT_TEMPLATE")
        ' CONFIRM_DELETE takes two values, %1 for the object type and %2 for its name. The plural
        ' form below takes only the type and appends a literal "(s)", so "file" shows as
        ' "file(s)".
        Call AppendYesNoQuest(oModule, "Are you sure you want to delete the %1 [%2]?", "CONFIRM_DELETE")
        Call AppendYesNoQuest(oModule, "Are you sure you want to delete the selected %1(s)?", "CONFIRM_DELETE_MULTIPLE")
        ' %1 here is the name of the template currently assigned. A Yes answer in this wording
        ' means clearing that assignment, not keeping it.
        Call AppendYesNoQuest(oModule, "You have not selected a template. The report was previously using the template [%1]. Would you like to clear the currently assigned template for this report so that the report does not use any template in the future?", "NO_TEMPLATE_SELECTED")
        ' The two vbNewLine values after the colon and dash leave a blank line, so the file path
        ' in %1 sits alone on its own line below the question.
        Call AppendYesNoQuest(oModule, "Are you sure you want to apply the update file to the Evdavia MetaBase? The file is: -" & vbNewLine & vbNewLine & "%1", "APPLY_UPDATE")
        Call AppendYesNoQuest(oModule, "The template file [%1] already exists. Would you like to replace this file?", "OVERWRITE_TEMPLATE")
        ' %2 comes before %1 in the sentence. %1 names the report and %2 the template, so a value
        ' meant for the report belongs to %1 even though it is printed second.
        Call AppendYesNoQuest(oModule, "Are you sure you want to unlink the template [%2] from the  report [%1]?", "UNASSIGN_TEMPLATE")
        Call AppendYesNoQuest(oModule, "This report has the Option to Place Parameters on the Second Worksheet set. This requires that the contents of the Second Sheet of WorkBook [%1] be cleared first. Is this okay?", "CONFIRM_PARAM_SHEET")
        Call AppendYesNoQuest(oModule, "Your Company has not been created in Evdavia for serialization. Would you like to create your company record now?", "NO_COMPANY")
        ' %1 is the default location offered. Yes accepts that default, and No implies choosing
        ' another area.
        Call AppendYesNoQuest(oModule, "Evdavia must be assigned a dedicated area for its client library files. This area has not been specified yet on this workstation. By default Evdavia will create the area on [%1]. You may specify another area however it is recommended that you use the default setting.  Would you like to allow Evdavia to use the default area?", "SPECIFY_LIBPATH")
        Call AppendYesNoQuest(oModule, "Evdavia must be shut down while running the update. Would you like Evdavia to shutdown now and run the update tool?", "ASK_SHUT_CLIENT_4_UPDATE")
        ' The wording is inverted from what a reader might expect. Yes means review the steps
        ' first, and the automatic run described in the opening paragraph matches a No answer.
        Call AppendYesNoQuest(oModule, "The Update tool will update outdated Software Library files on your workstation. It will attempt to automatically detect the components that require update. If you choose to Auto Run the updates then the detected libraries will be automatically updated." & vbNewLine & vbNewLine & "You may however choose to review the steps first and then run them manually." & vbNewLine & vbNewLine & "Would you like to review the steps first?", "REVIEW_UPDATES")
        Call AppendYesNoQuest(oModule, "Evdavia can remember (cache) this selection and use it for the remainder of your session. Do you want this selection to be reused for the session?", "CACHE_FOR_SESSION")
        Call AppendYesNoQuest(oModule, "Would you like to delete the download import file [%1]. If you successfully imported it then it is no longer required.", "DEL_ALX_FILE")
        ' The text spells out both answers: Yes keeps the output file named in %1, and No leaves
        ' the report with no output file.
        Call AppendYesNoQuest(oModule, "You did not specify an output file for the report. The output file is currently [%1]. Would you like to continue to use this output file. Press yes to continue using this file. Press no to have no output file for the report.", "UNASSIGN_OUTPUT_TO")
        ' %1 appears four times, each time naming the file or files to replace. A single value
        ' therefore has to read sensibly both as a subject ("%1 needs to be updated") and as an
        ' object ("replace %1").
        Call AppendYesNoQuest(oModule, "%1 needs to be updated in your Server folder. It is recommended that you allow Evdavia to attempt to update %1 now. If these file(s) are being accessed by other users or applications are using these files then the update will fail and you will have to manually copy these from your UpdateRepository folder into your Server folder. " & vbNewLine & vbNewLine & "Would you like to attempt to replace %1 now? Evdavia will have to shut down to attempt the update.", "ATTEMPT_CORE_UPDATE")
        Call AppendYesNoQuest(oModule, "Are you sure you want to Terminate the running report process [%1].", "KILL_REP_CONFIRM")
        Call AppendYesNoQuest(oModule, "Your Administrator has scheduled an update for this workstation. You must run this update before you will be allowed access to Evdavia. Would you like to run the update now?", "RUN_SCHEDULED_UPDATE")
        ' The all-workstations form takes no markers, while the single-workstation form on the
        ' next line names the workstation in %1.
        Call AppendYesNoQuest(oModule, "Are you sure you want to force all Evdavia client workstations to run a software update at next launch.", "CONFIRM_FORCE_ALL_CLI_UPADTES")
        Call AppendYesNoQuest(oModule, "Are you sure you want to force the Evdavia client workstation [%1] to run a software update at next launch.", "CONFIRM_FORCE_SINGLE_CLI_UPADTES")
        ' Three container-type change questions share one pattern: %1 is the container name, %2
        ' the current type and %3 the new type. The keys name the direction of the change, and
        ' each text states a different loss of information.
        Call AppendYesNoQuest(oModule, "IMPORTANT: You have chosen to change the container type for the container [%1] from a %2 to a %3. The graphical join information will be translated into raw SQL and you will no longer be able to use the graphical join tool to modify this container if you do this. Are you sure you want to do this?", "CHANGE_MODEL_TO_JOIN")
        Call AppendYesNoQuest(oModule, "IMPORTANT: You have chosen to change the container type for the container [%1] from a %2 to a %3. You will lose the original source container information if you do this. Are you sure you want to do this?", "CHANGE_JOIN_TO_MODEL")
        Call AppendYesNoQuest(oModule, "IMPORTANT: You have chosen to change the container type for the container [%1] from a %2 to a %3. The conversion will result in the loss of the source container information and you will have to enter it manually afterwards. Are you sure you want to do this?", "CHANGE_MODEL_TO_TABLE_OR_VIEW")
        Call AppendYesNoQuest(oModule, "Are you sure you want to delete the log file [%1].", "KILL_LOG_FILE")
        Call AppendYesNoQuest(oModule, "Cleaning up a template files Pivot Fields will open your template and remove all currently unused Pivot Field pivot items. Are you sure you want to do this.", "SCRUB_TEMPLATE")
        ' Yes saves and closes the cleaned template automatically, and No leaves it open for
        ' manual review. The next question likewise maps Yes to the pivot cache option and No to
        ' deleting items one by one.
        Call AppendYesNoQuest(oModule, "Cleaning up the template files Pivot Fields is complete. Would you like Evdavia to automatically save these changes to your template and close the template. To do this choose Yes. If you choose no then you can review the open template and save changes and close it down manually from within Excel. To review it in Excel choose No.", "AUTOSAVE_SCRUBBED_TEMPLATE")
        Call AppendYesNoQuest(oModule, "To remove unused Pivot Items from the Pivot Table(s) you can either switch the Pivot Cache(s) to not show items for missing records or you can let Evdavia attempt to delete all Pivot Items. The first option is fast but requires that the Pivot Table option 'Save Data with Table' to be switched off and will cause any manual groupings in the pivot table to be lost. The second option will attempt to remove each Pivot Item for the Pivot Fields you select one by one and can be very time consuming, but should be used if you have created manual groupings in your Pivot Table(s). You should not clear Pivot Fields that are used for Pivot Groupings or have been used in Pivot Groupings. Would you like to use the Pivot Cache Option?", "SWITCH_OFF_PIVOT_CACHE_ONLY")
        Call AppendYesNoQuest(oModule, "The Evdavia ActiveX Services are not registered on this machine. Would you like to allow Evdavia to attempt registration now (recommended)?", "REGISTER_ACTIVEX_SERVER")
        ' The next two questions are asked before deleting a report that other reports depend on.
        ' The first covers union reports and the second sub queries; both end with the same
        ' blank-line separated confirmation.
        Call AppendYesNoQuest(oModule, "The report is being used as a child report in in one or more union reports. If you delete it the union report(s) will no longer work?" & vbNewLine & vbNewLine & "Are you sure you want to delete it?", "REPORT_USED_IN_UNIONS")
        Call AppendYesNoQuest(oModule, "The report is being used in in one or more sub queries. If you delete it the report(s) that are using it will no longer work?" & vbNewLine & vbNewLine & "Are you sure you want to delete it?", "REPORT_USED_IN_SUB_QUERY")
        Call AppendYesNoQuest(oModule, "You have chosen to permanently delete the instance history for this report." & vbNewLine & vbNewLine & "Are you sure you want to delete it?", "PURGE_INSTANCE_HISTORY")
        ' %1 is the workstation and %2 the DAT file path. Yes means attempting to create what was
        ' not found.
        Call AppendYesNoQuest(oModule, "No Database Names can be located on the Workstation %1 with the DAT file path %2." & vbNewLine & vbNewLine & "Would you like to attempt to create it now?", "CREATE_PVS_PB_NAME")
        Call AppendYesNoQuest(oModule, "A Cube Report cannot be created without specifying a Cube File. Would you like to choose one and create the report? ", "RETRY_SPECIFY_CUB_FILE")
        Call AppendYesNoQuest(oModule, "A Cube Report cannot be created without specifying a Catalog. Would you like to choose one and create the report? ", "RETRY_SPECIFY_CATALOG")
        Call AppendYesNoQuest(oModule, "A Cube Report cannot be created without specifying a Cube. Would you like to choose one and create the report? ", "RETRY_SPECIFY_CUBE")
        ' These follow the same file-exists pattern as OVERWRITE_TEMPLATE, with %1 as the file
        ' name and Yes meaning replace.
        Call AppendYesNoQuest(oModule, "The cube file [%1] already exists. Would you like to replace this file?", "OVERWRITE_CUBE")
        ' The three MetaData folder questions differ by case: no folder chosen, a set already
        ' present where one is being installed, and no set present where one is expected. In each
        ' one Yes means choosing a folder again.
        Call AppendYesNoQuest(oModule, "You have not selected a folder to install the MetaData to and cannot continue.  Would you like to choose a folder?", "METADATA_PATH_NOT_SELECTED")
        Call AppendYesNoQuest(oModule, "A MetaData Set already exists in this folder and cannot be overwritten. Would you like to choose another folder? ", "RETRY_SPECIFY_METADATA_INSTALL_PATH")
        Call AppendYesNoQuest(oModule, "The MetaData does not exist in this folder. Would you like to choose another folder? ", "RETRY_SELECT_METADATA_PATH")
        Call AppendYesNoQuest(oModule, "You are about to switch MetaData and you will be prompted to connect to a new/existing MetaData set.  Do you wish to continue?", "METADATA_SWITCH")
        Call AppendYesNoQuest(oModule, "To Backup your MetaData and Templates Evdavia must shut down. Do you wish to continue?", "BACKUP_EVDAVIA_SHUTDOWN")
        Call AppendYesNoQuest(oModule, "To compact your MetaData Evdavia must shut down. Do you wish to continue?", "COMPACT_EVDAVIA_SHUTDOWN")
        ' The instance and audit folder questions share one shape, with the folder path in %1 and
        ' the offer to create it after a blank line.
        Call AppendYesNoQuest(oModule, "The report instance folder [%1] does not exist." & vbNewLine & vbNewLine & "Would you like to create the folder now?", "CREATE_INSTANCES_FOLDER")
        Call AppendYesNoQuest(oModule, "The report instance audit folder [%1] does not exist." & vbNewLine & vbNewLine & "Would you like to create the folder now?", "CREATE_AUDIT_FOLDER")
        Call AppendYesNoQuest(oModule, "You have not selected a folder to install local Cube files to and cannot continue.  Would you like to choose a folder?", "CUBE_FILE_PATH_NOT_SELECTED")
        ' %1 names the installed drivers and appears three times, while %2 names what is being
        ' installed and appears twice. Yes means continuing the installation despite the warning.
        Call AppendYesNoQuest(oModule, "The %1 drivers are installed on this machine." & vbNewLine & vbNewLine & "Continuing with the installation of %2 could cause problems with %1. These drivers may be being used by other applications." & vbNewLine & vbNewLine & "Would you like to continue installing %2?", "TRANSOFT_ALREADY_INSTALLED_SO_PROMPTY")
        Call AppendYesNoQuest(oModule, "Evdavia must be shut down to run the License Manager. Would you like Evdavia to shutdown now and run the License Manager?", "ASK_SHUT_CLIENT_4_LICENSE_MAN")
        Call AppendYesNoQuest(oModule, "An error occurred attempting to generate the cube. It is possible that the underlying data Container is problematic. Would you like to test all the Container's Expressions now?", "CUBE_FAIL_EXPRESSION_USER_CHECK")
        ' Neither of the last two questions has markers, so they are shown as written.
        Call AppendYesNoQuest(oModule, "You have made changes to the properties of this object. Would you like to save these changes?", "ASK_SAVE_OBJ_CHANGES")
        Call AppendYesNoQuest(oModule, "Are you sure you would like to run the replacement?", "ASK_RUN_REPLACEMENT")

    End Sub

    ''' <summary>
    ''' Public, unlike the question builder, so code outside CGlobals can call it. The texts report
    ''' a state or an outcome and put no yes/no choice to the user. The ten keys given to
    ''' AppendMessage do not clash with any question key above.
    ''' </summary>
    Public Sub BuildMessageCollection()
        ' SELECT_SOURCE and NO_TEMPLATE explain what must be set first and carry no markers. The
        ' question texts NO_CONTAINER and NO_TEMPLATE_SELECTED cover related situations under
        ' different keys.
        Call AppendMessage(oModule, "You must specify where the data for the report will come from. You do this by selecting a Source Data Container.", "SELECT_SOURCE")
        Call AppendMessage(oModule, "There is no template assigned to this report. You must first assign a template before you can perform this function.", "NO_TEMPLATE")
        Call AppendMessage(oModule, "The Lookup retrieval returned no data.", "NO_LOOKUP")
        Call AppendMessage(oModule, "There is no data for this report with the specified filters and parameters supplied.", "NO_DATA")
        Call AppendMessage(oModule, "There are no Pivot Tables in the template for the selected report.", "NO_PIVOT_TABLES")
        Call AppendMessage(oModule, "The template was created successfully and linked to the report.", "CREATE_TEMPLATE_SUCCESS")
        Call AppendMessage(oModule, "The cube was generated successfully.", "GENERATE_CUBE_SUCCESS")
        ' This failure text has no markers, so it cannot say which cube file was involved.
        Call AppendMessage(oModule, "A container for the generated local cube file was not created.", "CREATE_CUBE_CONTAINER_FAIL")
        ' %1 is the folder where creating a subfolder was refused, and it appears inside brackets.
        Call AppendMessage(oModule, "You do not have sufficient privileges to create a folder in [%1]. Please ensure you have read/write access to this folder or select a different folder.", "CUBE_FILE_CREATE_FOLDER_PERMISSION_ERROR")
        ' %1 names what the user should pick, so with "Cube" the text reads "Please select a
        ' Cube." The article "a" is fixed in the text whatever value fills %1.
        Call AppendMessage(oModule, "Please select a %1.", "MAKE_SELECTION")
    End Sub

End Class
