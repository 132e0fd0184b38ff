' Maps fixed string keys to display text for the add-folder, handshake, report import and export,
' stamp and compress screens, with English wording returned when a key has no entry. The caller
' hands in a keyed Collection through ResourcesCollection. Every text property then passes its
' key, its fallback and any arguments to GetValue. GetValue looks the key up in that collection,
' takes the entry's Value or the fallback, and fills numbered %n markers from the arguments. The
' collection reference is the only state the properties share, and nothing is cached, so each read
' reflects the collection held at that moment.
Imports PLCore

''' <summary>
''' Supplies the texts for the add-folder, handshake, import, export, stamp and compress screens.
''' Each property pairs one fixed key, mostly of the form "OBVOLOR.&lt;form or
''' module&gt;:&lt;NAME&gt;", with the English text used when that key is missing.
''' </summary>
Class CResxImp
	''' <summary>
	''' Keyed lookup table shared by every text property. It is assigned only through
	''' ResourcesCollection and read only in GetValue. Each entry must expose a Value member,
	''' because GetValue reads that member late-bound and returns it as the text.
	''' </summary>
	Dim mclnRes As Collection
	''' <summary>
	''' Has no getter, so the table cannot be read back through this class. Assigning a different
	''' collection changes the text returned by every later property read, since no result is stored
	''' between calls.
	''' </summary>
	WriteOnly Property ResourcesCollection As Collection
		Set(ByVal value As Collection)
			' Keeps the reference rather than a copy. Entries the caller later adds to or removes
			' from the same collection therefore show up in later lookups.
			mclnRes = value
		End Set
	End Property

	''' <summary>
	''' Message and title for the add-folder warning are looked up under separate keys. A
	''' translation can supply one and leave the other on its English fallback.
	''' </summary>
	ReadOnly Property MSG_WARNING_ENTERGROUPNAME As String
		Get
			Return GetValue("OBVOLOR.frmAddGroup:MSG_WARNING_ENTERGROUPNAME", "Please enter a name for the nex folder.")
		End Get
	End Property
	ReadOnly Property MSG_WARNING_TITLE_ENTERGROUPNAME As String
		Get
			Return GetValue("OBVOLOR.frmAddGroup:MSG_WARNING_TITLE_ENTERGROUPNAME", "Enter Text")
		End Get
	End Property
	''' <summary>
	''' No arguments are passed here, so any %n written into a translated entry for this key is
	''' returned exactly as typed.
	''' </summary>
	ReadOnly Property LABEL_IMPORTHANDSHAKE_INSTRUCTIONS As String
		Get
			Return GetValue("OBVOLOR.frmImportHandshake:LABEL_IMPORTHANDSHAKE_INSTRUCTIONS", "The report you are trying to import is licensed for usage. If you are importing this report to make changes for the licensed user then you must obtain a Handshake Pin Code from the Developer of the report (original owner of the Report Container). This Handshake Pin Code establishes a trust relationship between the two parties and can be reused for sending reports back and forth between them.")
		End Get
	End Property
	''' <summary>
	''' This is the class's Default property, so indexing an instance with a string, as in
	''' res(ex.Message), returns this text. With ErrDescription "disk full", the fallback becomes
	''' "An error occurred adding the folder. The error was [disk full]".
	''' </summary>
	Default ReadOnly Property [MSG_ERROR_ADDINGIMPORTFOLDER](ByVal ErrDescription As String) As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_ERROR_ADDINGIMPORTFOLDER", "An error occurred adding the folder. The error was [%1]", ErrDescription)
		End Get
	End Property

	ReadOnly Property MSG_ERROR_TITLE_ADDINGIMPORTFOLDER As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_ERROR_TITLE_ADDINGIMPORTFOLDER", "Unexpected Error")
		End Get
	End Property
	''' <summary>
	''' Each import-form check has a message and a title under the frmImportRep prefix: select
	''' folder, enter report name and select connection. The title keys repeat the message key with
	''' TITLE_ inserted.
	''' </summary>
	ReadOnly Property MSG_WARNING_REPORTIMPORT_SELECTFOLDER As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_WARNING_REPORTIMPORT_SELECTFOLDER", "Please select a Destination for the imported report. This destination is the Folder in the Report Manager that will contain the report.")
		End Get
	End Property
	ReadOnly Property MSG_WARNING_TITLE_REPORTIMPORT_SELECTFOLDER As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_WARNING_TITLE_REPORTIMPORT_SELECTFOLDER", "Select Folder")
		End Get
	End Property
	''' <summary>
	''' The name check pairs with the title key just below it. Both are plain texts with no
	''' placeholders to fill.
	''' </summary>
	ReadOnly Property MSG_WARNING_REPORTIMPORT_ENTERREPORTNAME As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_WARNING_REPORTIMPORT_ENTERREPORTNAME", "Please specify a name for the report.")
		End Get
	End Property
	ReadOnly Property MSG_WARNING_TITLE_REPORTIMPORT_ENTERREPORTNAME As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_WARNING_TITLE_REPORTIMPORT_ENTERREPORTNAME", "Name Report")
		End Get
	End Property
	''' <summary>
	''' Connection check message. Like the two checks above, it takes no arguments, so the text
	''' comes back unchanged apart from the lookup.
	''' </summary>
	ReadOnly Property MSG_WARNING_REPORTIMPORT_SELECTCONNECTION As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_WARNING_REPORTIMPORT_SELECTCONNECTION", "Please select a Connection that the imported report report will use.")
		End Get
	End Property
	ReadOnly Property MSG_WARNING_TITLE_REPORTIMPORT_SELECTCONNECTION As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:MSG_WARNING_TITLE_REPORTIMPORT_SELECTCONNECTION", "Select Connection")
		End Get
	End Property
	''' <summary>
	''' The modCompress keys from here through ERRORPART_COMPRESSINGFILE_UNKNOWNERROR pass no
	''' English wording of their own. Their text comes only from a matching collection entry.
	''' </summary>
	ReadOnly Property [ERROR_EXPANDINGFILE]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERROR_EXPANDINGFILE", "")
		End Get
	End Property
	ReadOnly Property [ERRORPART_EXPANDINGFILE_NOFILESSPECIFIED]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERRORPART_EXPANDINGFILE_NOFILESSPECIFIED", "")
		End Get
	End Property
	ReadOnly Property [ERRORPART_EXPANDINGFILE_CANTOPENINPUTFILE]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERRORPART_EXPANDINGFILE_CANTOPENINPUTFILE", "")
		End Get
	End Property
	ReadOnly Property [ERRORPART_EXPANDINGFILE_UNKNOWNERROR]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERRORPART_EXPANDINGFILE_UNKNOWNERROR", "")
		End Get
	End Property
	''' <summary>
	''' Same layout as the expand texts above: one ERROR key followed by three ERRORPART keys, for
	''' no files, cannot open input and unknown error.
	''' </summary>
	ReadOnly Property [ERROR_COMPRESSINGFILE]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERROR_COMPRESSINGFILE", "")
		End Get
	End Property
	ReadOnly Property [ERRORPART_COMPRESSINGFILE_NOFILESSPECIFIED]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERRORPART_COMPRESSINGFILE_NOFILESSPECIFIED", "")
		End Get
	End Property
	ReadOnly Property [ERRORPART_COMPRESSINGFILE_CANTOPENINPUTFILE]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERRORPART_COMPRESSINGFILE_CANTOPENINPUTFILE", "")
		End Get
	End Property
	ReadOnly Property [ERRORPART_COMPRESSINGFILE_UNKNOWNERROR]() As String
		Get
			Return GetValue("OBVOLOR.modCompress:ERRORPART_COMPRESSINGFILE_UNKNOWNERROR", "")
		End Get
	End Property
	''' <summary>
	''' The modGUI keys also carry no English wording. Their wording depends wholly on the resources
	''' collection.
	''' </summary>
	ReadOnly Property [MSG_ERROR_POPUNEXPECTEDERROR]() As String
		Get
			Return GetValue("OBVOLOR.modGUI:MSG_ERROR_POPUNEXPECTEDERROR", "")
		End Get
	End Property
	ReadOnly Property [MSG_ERROR_TITLE_POPUNEXPECTEDERROR]() As String
		Get
			Return GetValue("OBVOLOR.modGUI:MSG_ERROR_TITLE_POPUNEXPECTEDERROR", "")
		End Get
	End Property
	ReadOnly Property [MSG_ERROR_TITLE_COMMONEVENTERRORHANDLER_NONUSER]() As String
		Get
			Return GetValue("OBVOLOR.modGUI:MSG_ERROR_TITLE_COMMONEVENTERRORHANDLER_NONUSER", "")
		End Get
	End Property
	ReadOnly Property [MSG_ERROR_COMMONEVENTERRORHANDLER_LOGERROR]() As String
		Get
			Return GetValue("OBVOLOR.modGUI:MSG_ERROR_COMMONEVENTERRORHANDLER_LOGERROR", "")
		End Get
	End Property
	''' <summary>
	''' Four modIBrowsableExtensions keys, all without fallback wording and without arguments.
	''' </summary>
	ReadOnly Property [ERROR_FIELDFACTORY_COMBOERROR_REFVALUE]() As String
		Get
			Return GetValue("OBVOLOR.modIBrowsableExtensions:ERROR_FIELDFACTORY_COMBOERROR_REFVALUE", "")
		End Get
	End Property
	ReadOnly Property [ERROR_FIELDFACTORY_COMBOERROR_REFIDCOUNT]() As String
		Get
			Return GetValue("OBVOLOR.modIBrowsableExtensions:ERROR_FIELDFACTORY_COMBOERROR_REFIDCOUNT", "")
		End Get
	End Property
	ReadOnly Property [ERROR_GETIDOFDROPDOWNTEXT]() As String
		Get
			Return GetValue("OBVOLOR.modIBrowsableExtensions:ERROR_GETIDOFDROPDOWNTEXT", "")
		End Get
	End Property
	ReadOnly Property [ERROR_GETDESCOFID]() As String
		Get
			Return GetValue("OBVOLOR.modIBrowsableExtensions:ERROR_GETDESCOFID", "")
		End Get
	End Property
	''' <summary>
	''' Here the key prefix names a module or class rather than a form. The lookup treats the whole
	''' key as one opaque string, prefix included.
	''' </summary>
	ReadOnly Property [ERROR_GETASSOCIATEDEXE]() As String
		Get
			Return GetValue("OBVOLOR.modWebBrowse:ERROR_GETASSOCIATEDEXE", "")
		End Get
	End Property
	ReadOnly Property [ERROR_LOGMESSAGE_LOGFILENOTSET]() As String
		Get
			Return GetValue("OBVOLOR.Clogging:ERROR_LOGMESSAGE_LOGFILENOTSET", "")
		End Get
	End Property
	''' <summary>
	''' The PLRepOut block starts here and runs to the end of the class, apart from the
	''' frmImportRep, frmAddGroup, frmImportHandshake and frmStamp labels and the MESSAGE keys
	''' further down.
	''' </summary>
	ReadOnly Property [MSG_WARNING_EXPORTREPORT_CONNECTIONNOTSET]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_WARNING_EXPORTREPORT_CONNECTIONNOTSET", "")
		End Get
	End Property
	''' <summary>
	''' Takes no argument, unlike the three progress texts below, which each fill a report name into
	''' [%1].
	''' </summary>
	ReadOnly Property [ARG_SIMPLEPROGRESS_EXPORTREPORT]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_SIMPLEPROGRESS_EXPORTREPORT", "")
		End Get
	End Property
	''' <summary>
	''' RangeName fills [%1]. For RangeName "Totals", the fallback reads "...an optional Range
	''' clearing set for the Range [Totals]. Would you like the range cleared before exporting?"
	''' </summary>
	ReadOnly Property [PROMPT_EXPORTREPORT_CLEARRANGE](ByVal RangeName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_EXPORTREPORT_CLEARRANGE", "The report you are exporting has an optional Range clearing set for the Range [%1]. Would you like the range cleared before exporting?", RangeName)
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_EXPORTREPORT_CLEARRANGE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_EXPORTREPORT_CLEARRANGE", "Confirm Clear Workbook Range")
		End Get
	End Property
	''' <summary>
	''' Clearing, cleared and exporting-template progress texts share one shape. ReportName "Sales"
	''' gives "Clearing Ranges [Sales]...", "Cleared Ranges [Sales]..." and "Exporting Template
	''' [Sales]...".
	''' </summary>
	ReadOnly Property [ARG_SIMPLEPROGRESS_EXPORTREPORT_CLEARINGRANGES](ByVal ReportName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_SIMPLEPROGRESS_EXPORTREPORT_CLEARINGRANGES", "Clearing Ranges [%1]...", ReportName)
		End Get
	End Property
	ReadOnly Property [ARG_SIMPLEPROGRESS_EXPORTREPORT_CLEAREDRANGES](ByVal ReportName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_SIMPLEPROGRESS_EXPORTREPORT_CLEAREDRANGES", "Cleared Ranges [%1]...", ReportName)
		End Get
	End Property
	ReadOnly Property [ARG_SIMPLEPROGRESS_EXPORTREPORT_EXPORTINGTEMPLATE](ByVal ReportName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_SIMPLEPROGRESS_EXPORTREPORT_EXPORTINGTEMPLATE", "Exporting Template [%1]...", ReportName)
		End Get
	End Property
	''' <summary>
	''' Each fallback here is a file-dialog filter in alternating description|pattern form. This one
	''' yields two choices, compressed *.ol_ and plain *.olx. A translated entry has to keep the
	''' same alternating layout for its patterns to line up.
	''' </summary>
	ReadOnly Property [ARG_GETFILE_EXPORTREPORT_CUBECOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_EXPORTREPORT_CUBECOMPRESSEDSAVEASTYPE", "Compressed Export File (*.ol_)|*.ol_|Export File (*.olx)|*.olx")
		End Get
	End Property
	''' <summary>
	''' Same two-choice layout as the cube filter, using the el_ and elx extensions.
	''' </summary>
	ReadOnly Property [ARG_GETFILE_EXPORTREPORT_ETLCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_EXPORTREPORT_ETLCOMPRESSEDSAVEASTYPE", "Compressed Export File (*.el_)|*.el_|Export File (*.elx)|*.elx")
		End Get
	End Property
	''' <summary>
	''' Same two-choice layout again, using the al_ and alx extensions.
	''' </summary>
	ReadOnly Property [ARG_GETFILE_EXPORTREPORT_OTHERCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_EXPORTREPORT_OTHERCOMPRESSEDSAVEASTYPE", "Compressed Export File (*.al_)|*.al_|Export File (*.alx)|*.alx")
		End Get
	End Property
	''' <summary>
	''' The non-compressed variants offer only the plain extension, a single description|pattern
	''' pair.
	''' </summary>
	ReadOnly Property [ARG_GETFILE_EXPORTREPORT_CUBENONCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_EXPORTREPORT_CUBENONCOMPRESSEDSAVEASTYPE", "Export File (*.olx)|*.olx")
		End Get
	End Property
	ReadOnly Property [ARG_GETFILE_EXPORTREPORT_ETLNONCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_EXPORTREPORT_ETLNONCOMPRESSEDSAVEASTYPE", "Export File (*.elx)|*.elx")
		End Get
	End Property
	ReadOnly Property [ARG_GETFILE_EXPORTREPORT_OTHERNONCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_EXPORTREPORT_OTHERNONCOMPRESSEDSAVEASTYPE", "Export File (*.alx)|*.alx")
		End Get
	End Property
    ReadOnly Property [ARG_GETFILE_EXPORTREPORT_SAVEASTITLE]() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_EXPORTREPORT_SAVEASTITLE", "Save Export File As")
        End Get
    End Property
    ''' <summary>
    ''' strSaveAs fills [%1]. With "C:\out.olx" the fallback reads "A file by the name [C:\out.olx]
    ''' already exists. Would you like to replace it?"
    ''' </summary>
    ReadOnly Property [PROMPT_EXPORTREPORT_SAVEASFILEEXISTS](ByVal strSaveAs As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_EXPORTREPORT_SAVEASFILEEXISTS", "A file by the name [%1] already exists. Would you like to replace it?", strSaveAs)
		End Get
	End Property
    ReadOnly Property [PROMPT_TITLE_EXPORTREPORT_SAVEASFILEEXISTS]() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_EXPORTREPORT_SAVEASFILEEXISTS", "Replace File")
        End Get
    End Property
    ''' <summary>
    ''' This message has no English fallback, while its title just below falls back to "Report
    ''' Export".
    ''' </summary>
    ReadOnly Property [MSG_EXPORTSUCCEEDED_FILEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_EXPORTSUCCEEDED_FILEEXISTS", "")
		End Get
    End Property
    ReadOnly Property [MSG_TITLE_EXPORTSUCCEEDED_FILEEXISTS]() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_TITLE_EXPORTSUCCEEDED_FILEEXISTS", "Report Export")
        End Get
    End Property
    ''' <summary>
    ''' Takes two arguments passed as one array, in order, to %1 and %2. With AdminToolAlias "Admin"
    ''' and ReportManagerAlias "Manager", step 1 names "the Admin of the destination system" and
    ''' step 2 names "a folder in the Manager". The vbNewLine pairs produce blank lines between the
    ''' parts.
    ''' </summary>
    ReadOnly Property MSG_EXPORTSUCCEEDED(ByVal AdminToolAlias As String, ByVal ReportManagerAlias As String) As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_EXPORTSUCCEEDED", "Export succeeded. To import this report into another system do one of the following:" & vbNewLine & vbNewLine & "1. Select a destination connection in the %1 of the destination system and run the Import Report function from the Tools menu." & vbNewLine & vbNewLine & "2. Select a folder in the %2 and run the Import Report function from the Tools menu.", New Object() {AdminToolAlias, ReportManagerAlias})
        End Get
    End Property
    ''' <summary>
    ''' Shares the fallback "Report Export" with MSG_TITLE_EXPORTSUCCEEDED_FILEEXISTS, but each key
    ''' is looked up on its own.
    ''' </summary>
    ReadOnly Property MSG_TITLE_EXPORTSUCCEEDED() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_TITLE_EXPORTSUCCEEDED", "Report Export")
        End Get
    End Property
    ''' <summary>
    ''' The marker has no brackets here. A filename of "a.olx" yields "Cannot find the file a.olx."
    ''' </summary>
    ReadOnly Property [ERROR_GETREPIMPORTFILEDETAILS_FILENOTEXIST](ByVal filename As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ERROR_GETREPIMPORTFILEDETAILS_FILENOTEXIST", "Cannot find the file %1.", filename)
		End Get
	End Property
	''' <summary>
	''' Same wording as the one above, under a different key. Here the argument is the expanded
	''' path.
	''' </summary>
	ReadOnly Property [ERROR_GETREPIMPORTFILEDETAILS_EXPANDFILENOTEXIST](ByVal ExpandPath As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ERROR_GETREPIMPORTFILEDETAILS_EXPANDFILENOTEXIST", "Cannot find the file %1.", ExpandPath)
		End Get
	End Property
	''' <summary>
	''' Import filters use the same extensions as the export filters above. The OLAP and ETL
	''' descriptions here carry those words, while the export side says only "Export File".
	''' </summary>
	ReadOnly Property [ARG_GETFILE_IMPORTREPORT_OLAPCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_IMPORTREPORT_OLAPCOMPRESSEDSAVEASTYPE", "Compressed OLAP Export File (*.ol_)|*.ol_|OLAP Export File (*.olx)|*.olx")
		End Get
	End Property
	ReadOnly Property [ARG_GETFILE_IMPORTREPORT_ETLCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_IMPORTREPORT_ETLCOMPRESSEDSAVEASTYPE", "Compressed ETL Export File (*.el_)|*.el_|ETL Export File (*.elx)|*.elx")
		End Get
	End Property
	ReadOnly Property [ARG_GETFILE_IMPORTREPORT_OTHERCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_IMPORTREPORT_OTHERCOMPRESSEDSAVEASTYPE", "Compressed Export File (*.al_)|*.al_|Export File (*.alx)|*.alx")
		End Get
	End Property
	''' <summary>
	''' The OLAP and ETL non-compressed descriptions here have no pattern in parentheses. Only the
	''' part after the pipe acts as the pattern.
	''' </summary>
	ReadOnly Property [ARG_GETFILE_IMPORTREPORT_OLAPNONCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_IMPORTREPORT_OLAPNONCOMPRESSEDSAVEASTYPE", "OLAP Export File|*.olx")
		End Get
	End Property
	ReadOnly Property [ARG_GETFILE_IMPORTREPORT_ETLNONCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_IMPORTREPORT_ETLNONCOMPRESSEDSAVEASTYPE", "ETL Export File|*.elx")
		End Get
	End Property
	ReadOnly Property [ARG_GETFILE_IMPORTREPORT_OTHERNONCOMPRESSEDSAVEASTYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_IMPORTREPORT_OTHERNONCOMPRESSEDSAVEASTYPE", "Export File (*.alx)|*.alx")
		End Get
	End Property
	ReadOnly Property [ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETFILE_IMPORTREPORT_SELECTIMPORTFILE", "Select Import File")
		End Get
	End Property
	''' <summary>
	''' A third key with the "Cannot find the file %1." fallback, this one for the import path.
	''' </summary>
	ReadOnly Property [ERROR_IMPORTREPORT_EXPANDFILENOTEXIST](ByVal ExpandPath As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ERROR_IMPORTREPORT_EXPANDFILENOTEXIST", "Cannot find the file %1.", ExpandPath)
		End Get
	End Property
	''' <summary>
	''' Import progress texts take no report name, unlike the export progress texts.
	''' </summary>
	ReadOnly Property [ARG_SIMPLEPROGRESS_IMPORTREPORT_READINGIMPORTFILE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_SIMPLEPROGRESS_IMPORTREPORT_READINGIMPORTFILE", "Reading Import File")
		End Get
	End Property
	ReadOnly Property [ARG_SIMPLEPROGRESS_IMPORTREPORT_GENERATINGTEMPLATEFILE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_SIMPLEPROGRESS_IMPORTREPORT_GENERATINGTEMPLATEFILE", "Generating Template File")
		End Get
	End Property
    ''' <summary>
    ''' Success message with no arguments. Its title is the key just below, whose name ends in
    ''' FILEEXISTS.
    ''' </summary>
    ReadOnly Property [MSG_IMPORTSUCCEEDED]() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_IMPORTSUCCEEDED", "Import Succeeded.")
        End Get
    End Property
    ReadOnly Property [MSG_TITLE_IMPORTSUCCEEDED_FILEEXISTS]() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_TITLE_IMPORTSUCCEEDED_FILEEXISTS", "Import Report")
        End Get
    End Property
    ''' <summary>
    ''' strErr fills [%1] at the end of the long explanation. Two separate title keys below both
    ''' fall back to "Import Failed".
    ''' </summary>
    ReadOnly Property [MSG_ERROR_METABASEOUTDATED](ByVal strErr As String) As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_ERROR_METABASEOUTDATED", "The import failed due to a version incompatibility between the data structures of the system that was used to create the ALX file and the data structures in this system. Please apply all Metabase Updates by downloading the latest software updates. The error generated was [%1]", strErr)
        End Get
    End Property
    ReadOnly Property [MSG_ERROR_TITLE_METABASEOUTDATED]() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_ERROR_TITLE_METABASEOUTDATED", "Import Failed")
        End Get
    End Property
    ReadOnly Property [MSG_ERROR_TITLE_GENERALIMPORTFAILURE]() As String
        Get
            Return GetValue("OBVOLOR.PLRepOut:MSG_ERROR_TITLE_GENERALIMPORTFAILURE", "Import Failed")
        End Get
    End Property
    ''' <summary>
    ''' strTemplateFile fills [%1] in a prompt whose fallback says Yes means choosing a new name and
    ''' No means overwriting. Its title and the input-box text and title for the new name follow as
    ''' three more keys.
    ''' </summary>
    ReadOnly Property [PROMPT_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS](ByVal strTemplateFile As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS", "A file by the name [%1] already exists and may be being used by other reports as a template." & vbNewLine & vbNewLine & "It is not recommended that you replace the file unless you are sure that no other reports need the file. Would you like to specify a new name for the file?" & vbNewLine & vbNewLine & "Choose yes to specify a new name and No to overwrite the existing file.", strTemplateFile)
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS", "Specify New File Name")
		End Get
	End Property
	ReadOnly Property [INPUTBOX_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:INPUTBOX_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS", "Please specify a new file name for the report template file.")
		End Get
	End Property
	ReadOnly Property [INPUTBOX_TITLE_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:INPUTBOX_TITLE_IMPORTREPORT_CREATEREPORT_TEMPLATEEXISTS", "Name the Template")
		End Get
	End Property
	''' <summary>
	''' Same four-key arrangement as the template case: prompt, prompt title, input-box text and
	''' input-box title. Here strCubeFile fills [%1].
	''' </summary>
	ReadOnly Property [PROMPT_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS](ByVal strCubeFile As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS", "A file by the name [%1] already exists and may be being used by other cube definitions." & vbNewLine & vbNewLine & "It is not recommended that you use this name unless you are sure that no other cube definition uses the file. Would you like to specify a new name for the file?" & vbNewLine & vbNewLine & "Choose yes to specify a new name and No to overwrite the existing file.", strCubeFile)
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS", "Specify New File Name")
		End Get
	End Property
	ReadOnly Property [INPUTBOX_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:INPUTBOX_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS", "Please specify a new file name for the cube file.")
		End Get
	End Property
	ReadOnly Property [INPUTBOX_TITLE_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:INPUTBOX_TITLE_IMPORTREPORT_CREATEREPORT_CUBEFILEEXISTS", "Name the Cube File")
		End Get
	End Property
	''' <summary>
	''' FieldName is written straight into the fallback and is also passed as an argument. With
	''' FieldName "SortOrder" the English text already reads "[SortOrder]", and the replace step
	''' finds no %1 to change. A translated entry needs its own %1 to show the name.
	''' </summary>
	ReadOnly Property [PROMPT_IMPORTREPORT_CREATEREPORT_METABASEOUTDATED](ByVal FieldName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_IMPORTREPORT_CREATEREPORT_METABASEOUTDATED", "The import file containes a report property [" & FieldName & "] that cannot be imported due to the older version of metabase of the target system. If you continue with the import and the property was used in the source report then the imported report may produce different results to those intended by the report author." & vbNewLine & vbNewLine & "Would you like to continue with the import?", FieldName)
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_METABASEOUTDATED]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_IMPORTREPORT_CREATEREPORT_METABASEOUTDATED", "Different Metabase Version")
		End Get
	End Property
	''' <summary>
	''' ContainerName fills [%1]. The fallback's closing sentence says Yes keeps the existing
	''' container and No creates a new one.
	''' </summary>
	ReadOnly Property [PROMPT_IMPORTREPORT_LOCATECONTAINER_CONTAINEREXISTS](ByVal ContainerName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_IMPORTREPORT_LOCATECONTAINER_CONTAINEREXISTS", "The report that you are importing refers to a Container by the name of [%1] and a Container by this name already exists. Would you like the import to use this Container for the reports data." & vbNewLine & vbNewLine & "Choose Yes to use this one and No to create a new one.", ContainerName)
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_IMPORTREPORT_LOCATECONTAINER_CONTAINEREXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_IMPORTREPORT_LOCATECONTAINER_CONTAINEREXISTS", "Confirm Report Source Container")
		End Get
	End Property
	''' <summary>
	''' A message and a section heading for the bulk-import connection error, looked up separately.
	''' </summary>
	ReadOnly Property [ERROR_BULKIMPORT_INVALIDCONNECTION]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ERROR_BULKIMPORT_INVALIDCONNECTION", "Invalid Connection Specified")
		End Get
	End Property
	ReadOnly Property [ERROR_SECTION_BULKIMPORT_INVALIDCONNECTION]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ERROR_SECTION_BULKIMPORT_INVALIDCONNECTION", "Bulk Import")
		End Get
	End Property
	ReadOnly Property [ARG_GETUSERSELECTPATH_BULKIMPORT_SELECTFOLDER]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_GETUSERSELECTPATH_BULKIMPORT_SELECTFOLDER", "Select Source Folder")
		End Get
	End Property
	''' <summary>
	''' The compress pair: the source filter offers xls and xlt workbooks, and the save filter
	''' offers xl_.
	''' </summary>
	ReadOnly Property [ARG_COMPRESSBOOK_EXCELFILETYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_COMPRESSBOOK_EXCELFILETYPE", "Excel Book (*.xls)|*.xls|Excel Template (*.xlt)|*.xlt")
		End Get
	End Property
	ReadOnly Property [ARG_COMPRESSBOOK_TITLE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_COMPRESSBOOK_TITLE", "Select Excel File")
		End Get
	End Property
	ReadOnly Property [ARG_COMPRESSBOOK_COMPRESSEDFILE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_COMPRESSBOOK_COMPRESSEDFILE", "Compressed Excel File (*.xl_)|*.xl_")
		End Get
	End Property
	ReadOnly Property [ARG_COMPRESSBOOK_SAVEAS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_COMPRESSBOOK_SAVEAS", "Save Compressed File As")
		End Get
	End Property
	''' <summary>
	''' The parameter has no declared type, so it is an Object. If a caller passes an array,
	''' GetValue spreads its elements over %1, %2 and so on instead of treating it as one value.
	''' </summary>
	ReadOnly Property [PROMPT_OBVOLOR_COMPRESSFILE_FILEEXISTS](ByVal strSaveAs) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_OBVOLOR_COMPRESSFILE_FILEEXISTS", "A file by the name [%1] already exists. Would you like to replace it?", strSaveAs)
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_OBVOLOR_COMPRESSFILE_FILEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_OBVOLOR_COMPRESSFILE_FILEEXISTS", "Replace File")
		End Get
	End Property
	''' <summary>
	''' Three arguments in order: %1 file, %2 size, %3 ratio. With {"out.xl_", "120", "35"} the
	''' result is "File Compress Succeeded. The file [out.xl_] is 120 KB on disk." followed by a new
	''' line and "Compression Percentage : 35%". The trailing % stays because only "%3" is replaced.
	''' </summary>
	ReadOnly Property [MSG_OBVOLOR_COMPRESSFILESUCCEEDED](ByVal strSaveAs As String, ByVal strFileSize As String, ByVal CompRatio As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_OBVOLOR_COMPRESSFILESUCCEEDED", "File Compress Succeeded. The file [%1] is %2 KB on disk." & vbNewLine & "Compression Percentage : %3%", New Object() {strSaveAs, strFileSize, CompRatio})
		End Get
	End Property
	ReadOnly Property [MSG_TITLE_OBVOLOR_COMPRESSFILESUCCEEDED]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_TITLE_OBVOLOR_COMPRESSFILESUCCEEDED", "Compress Succeeded")
		End Get
	End Property
	''' <summary>
	''' The uncompress fallbacks mirror the compress ones. This EXCELFILETYPE text is the compressed
	''' xl_ filter, and UNCOMPRESSBOOK_COMPRESSEDFILE below holds the xls/xlt filter, the reverse of
	''' what the names suggest.
	''' </summary>
	ReadOnly Property [ARG_UNCOMPRESSBOOK_EXCELFILETYPE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_UNCOMPRESSBOOK_EXCELFILETYPE", "Compressed Excel File (*.xl_)|*.xl_")
		End Get
	End Property
	ReadOnly Property [ARG_UNCOMPRESSBOOK_TITLE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_UNCOMPRESSBOOK_TITLE", "Select Compressed Excel File")
		End Get
	End Property
	ReadOnly Property [ARG_UNCOMPRESSBOOK_COMPRESSEDFILE]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_UNCOMPRESSBOOK_COMPRESSEDFILE", "Excel Book (*.xls)|*.xls|Excel Template (*.xlt)|*.xlt")
		End Get
	End Property
	ReadOnly Property [ARG_UNCOMPRESSBOOK_SAVEAS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ARG_UNCOMPRESSBOOK_SAVEAS", "Save File As")
		End Get
	End Property
	ReadOnly Property [PROMPT_OBVOLOR_UNCOMPRESSFILE_FILEEXISTS](ByVal strSaveAs As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_OBVOLOR_UNCOMPRESSFILE_FILEEXISTS", "A file by the name [%1] already exists. Would you like to replace it?", strSaveAs)
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_OBVOLOR_UNCOMPRESSFILE_FILEEXISTS]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_OBVOLOR_UNCOMPRESSFILE_FILEEXISTS", "Replace File")
		End Get
	End Property
	''' <summary>
	''' Two arguments: the file name into [%1] and the size into %2. For example, {"a.xls", "64"}
	''' gives "...The file [a.xls] is 64 KB on disk."
	''' </summary>
	ReadOnly Property [MSG_OBVOLOR_UNCOMPRESSFILESUCCEEDED](ByVal strSaveAs As String, ByVal FileSize As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_OBVOLOR_UNCOMPRESSFILESUCCEEDED", "File UnCompress Succeeded. The file [%1] is %2 KB on disk.", New Object() {strSaveAs, FileSize})
		End Get
	End Property
	ReadOnly Property [MSG_TITLE_OBVOLOR_UNCOMPRESSFILESUCCEEDED]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_TITLE_OBVOLOR_UNCOMPRESSFILESUCCEEDED", "UnCompress Succeeded")
		End Get
	End Property
	''' <summary>
	''' RepVer goes to %1, the file's version, and ThisVersion to %2, the running one. Swapping the
	''' array order would swap them in the text. With {"3.2", "3.1"} the fallback names version 3.2
	''' first, then 3.1.
	''' </summary>
	ReadOnly Property [PROMPT_OBVOLOR_ASSERTVERSIONCOMPAT](ByVal RepVer As String, ByVal ThisVersion As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_OBVOLOR_ASSERTVERSIONCOMPAT", "Warning: This report was created with a newer version of the Evdavia Export/Import library (version %1) and may contain incompatible features. This version is %2. It is advisable to update your software before importing the file. Are you sure you wish to continue trying to import this file?", New Object() {RepVer, ThisVersion})
		End Get
	End Property
	ReadOnly Property [PROMPT_TITLE_OBVOLOR_ASSERTVERSIONCOMPAT]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_TITLE_OBVOLOR_ASSERTVERSIONCOMPAT", "File Version Compatability")
		End Get
	End Property
	''' <summary>
	''' A fixed message with no arguments, for an ownership option value that is not recognised.
	''' </summary>
	ReadOnly Property [ERROR_OBVOLOR_NEWCREATORNAMESTAMP]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ERROR_OBVOLOR_NEWCREATORNAMESTAMP", "Unexpected program logic error. Unknown Ownership Option")
		End Get
	End Property
	''' <summary>
	''' The fallback starts with a space, which GetValue keeps. ReportName "Sales" gives " for
	''' Report [Sales]".
	''' </summary>
	ReadOnly Property [FORMTITLE_OBVOLOR_USERSELEXPOPTIONS_FRMSTAMP](ByVal ReportName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:FORMTITLE_OBVOLOR_USERSELEXPOPTIONS_FRMSTAMP", " for Report [%1]", ReportName)
		End Get
	End Property
	ReadOnly Property [LABEL_OBVOLOR_USERSELEXPOPTIONS_NOCREATOR]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:LABEL_OBVOLOR_USERSELEXPOPTIONS_NOCREATOR", "No Creator Assigned")
		End Get
	End Property
	''' <summary>
	''' The fallback ends with two vbNewLine, and they are kept in the result after [%1] is filled.
	''' </summary>
	ReadOnly Property [ERROR_OBVOLOR_CLEARBOOKRANGES](ByVal strClearing As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:ERROR_OBVOLOR_CLEARBOOKRANGES", "Error Clearing [%1]" & vbNewLine & vbNewLine, strClearing)
		End Get
	End Property
	''' <summary>
	''' The metabase-version prompt and heading have no English fallback wording.
	''' </summary>
	ReadOnly Property [PROMPT_SEL_METABASE_VER]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_SEL_METABASE_VER", "")
		End Get
	End Property
	ReadOnly Property [PROMPT_SEL_METABASE_VER_HEAD]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:PROMPT_SEL_METABASE_VER_HEAD", "")
		End Get
	End Property
	''' <summary>
	''' Field labels for the frmImportRep details. All carry English fallbacks except LAB_NEW_FOLDER
	''' further down.
	''' </summary>
	ReadOnly Property [LABEL_REPORT_NAME]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LABEL_REPORT_NAME", "Report Name")
		End Get
	End Property
	ReadOnly Property [LABEL_CREATEOR_CO]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LABEL_CREATEOR_CO", "Created by Company")
		End Get
	End Property
	ReadOnly Property [LABEL_REP_CONT_SRC]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LABEL_REP_CONT_SRC", "Report Container Source")
		End Get
	End Property
	ReadOnly Property [LAB_CREATE_TIME]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_CREATE_TIME", "Creation Time")
		End Get
	End Property
	ReadOnly Property [LAB_ORIG_TEMP_NAME]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_ORIG_TEMP_NAME", "Original Template Name")
		End Get
	End Property
	ReadOnly Property [LAB_TEMPLATE_SIZE]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_TEMPLATE_SIZE", "Template File Size (bytes)")
		End Get
	End Property
	ReadOnly Property [LAB_ORIG_CONNECT_NAME]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_ORIG_CONNECT_NAME", "Original Connection Name")
		End Get
	End Property
	ReadOnly Property [LAB_ORIG_CONNECT_TYPE]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_ORIG_CONNECT_TYPE", "Original Connection Type")
		End Get
	End Property
	ReadOnly Property [LAB_EXPORT_LIB_VER]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_EXPORT_LIB_VER", "Export Library Version")
		End Get
	End Property
	ReadOnly Property [LAB_IMPORT_LIB_VER]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_IMPORT_LIB_VER", "Import Library Version")
		End Get
	End Property
	ReadOnly Property [LAB_TARGET_CONN]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_TARGET_CONN", "Target Connection")
		End Get
	End Property
	ReadOnly Property [LAB_TARGET_CONN_TYPE]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_TARGET_CONN_TYPE", "Target Connection Type")
		End Get
	End Property
	ReadOnly Property [LAB_REP_DESTINATION]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_REP_DESTINATION", "Report Destination")
		End Get
	End Property
	''' <summary>
	''' Unlike the labels around it, this key has no fallback wording.
	''' </summary>
	ReadOnly Property [LAB_NEW_FOLDER]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_NEW_FOLDER", "")
		End Get
	End Property
	ReadOnly Property [LAB_BUTTON_IMPORT]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_BUTTON_IMPORT", "Import")
		End Get
	End Property
	ReadOnly Property [LAB_BUTTON_CANCEL]() As String
		Get
			Return GetValue("OBVOLOR.frmImportRep:LAB_BUTTON_CANCEL", "Cancel")
		End Get
	End Property
	''' <summary>
	''' This key has no "OBVOLOR.&lt;form&gt;:" prefix. A translation entry must use the bare name
	''' exactly as written here to be found.
	''' </summary>
	ReadOnly Property [LAB_IMPORT_REPORT_BOX_HEADER]() As String
		Get
			Return GetValue("LAB_IMPORT_REPORT_BOX_HEADER", "Import Report")
		End Get
	End Property
	''' <summary>
	''' frmAddGroup labels. LAB_ADD_FOLDER falls back to "New", while LAB_ENTER_FOLDER_NAME has no
	''' fallback wording.
	''' </summary>
	ReadOnly Property [LAB_ADD_FOLDER]() As String
		Get
			Return GetValue("OBVOLOR.frmAddGroup:LAB_ADD_FOLDER", "New")
		End Get
	End Property
	ReadOnly Property [LAB_ENTER_FOLDER_NAME]() As String
		Get
			Return GetValue("OBVOLOR.frmAddGroup:LAB_ENTER_FOLDER_NAME", "")
		End Get
	End Property
	''' <summary>
	''' The frmImportHandshake labels from here through LAB_AUTHORISE_IMPORT have no fallback
	''' wording, unlike the handshake instructions near the top.
	''' </summary>
	ReadOnly Property [LAB_REP_LICENSED_TO]() As String
		Get
			Return GetValue("OBVOLOR.frmImportHandshake:LAB_REP_LICENSED_TO", "")
		End Get
	End Property
	ReadOnly Property [LAB_REP_DEVELOPER]() As String
		Get
			Return GetValue("OBVOLOR.frmImportHandshake:LAB_REP_DEVELOPER", "")
		End Get
	End Property
	ReadOnly Property [LAB_ENT_HANDSHAKE_PIN]() As String
		Get
			Return GetValue("OBVOLOR.frmImportHandshake:LAB_ENT_HANDSHAKE_PIN", "")
		End Get
	End Property
	ReadOnly Property [LAB_ATTEMPT_IMPORT]() As String
		Get
			Return GetValue("OBVOLOR.frmImportHandshake:LAB_ATTEMPT_IMPORT", "")
		End Get
	End Property
	ReadOnly Property [LAB_AUTHORISE_IMPORT]() As String
		Get
			Return GetValue("OBVOLOR.frmImportHandshake:LAB_AUTHORISE_IMPORT", "")
		End Get
	End Property
	''' <summary>
	''' The frmStamp labels from here through LAB_IMP_LOCK_EXPR_IN_DEST_SYS all rely on the
	''' collection for their wording.
	''' </summary>
	ReadOnly Property [LAB_EXPORT_OPTIONS]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_EXPORT_OPTIONS", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_ALLOW_ANYONE]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_ALLOW_ANYONE", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_ALLOW_ANYONE_NO_REDIST]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_ALLOW_ANYONE_NO_REDIST", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_THIS_CO_ONLY]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_THIS_CO_ONLY", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_CONT_OWNER_IN_DEST_SYS]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_CONT_OWNER_IN_DEST_SYS", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_RETAIN_OWNER]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_RETAIN_OWNER", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_REMOVE_OWNER]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_REMOVE_OWNER", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_ALLOW_OWNERSHIP_TAKEOVER]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_ALLOW_OWNERSHIP_TAKEOVER", "")
		End Get
	End Property
	ReadOnly Property [LAB_CHANGE_OWNER_AT_IMPORT]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_CHANGE_OWNER_AT_IMPORT", "")
		End Get
	End Property
	''' <summary>
	''' Key and property both lack the LAB_ prefix that the neighbouring stamp labels use. A
	''' translation entry has to use the key exactly as written.
	''' </summary>
	ReadOnly Property [PROTECT_IN_DEST_SYS]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:PROTECT_IN_DEST_SYS", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_LOCK_CONT_IN_DEST_SYS]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_LOCK_CONT_IN_DEST_SYS", "")
		End Get
	End Property
	ReadOnly Property [LAB_IMP_LOCK_EXPR_IN_DEST_SYS]() As String
		Get
			Return GetValue("OBVOLOR.frmStamp:LAB_IMP_LOCK_EXPR_IN_DEST_SYS", "")
		End Get
	End Property
	''' <summary>
	''' ExprName fills [%1]. For "Margin" the fallback begins "Expression [Margin] does not exist in
	''' the source container...".
	''' </summary>
	ReadOnly Property [MSG_ERROR_MISSING_EXPRESSION_FOR_IMPORT](ByVal ExprName As String) As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_ERROR_MISSING_EXPRESSION_FOR_IMPORT", "Expression [%1] does not exist in the source container and is required by the import file. Please re-import but allowing a new container to be created by the import.", ExprName)
		End Get
	End Property
	''' <summary>
	''' The fallback ends with a space, and that space is kept in the returned title.
	''' </summary>
	ReadOnly Property [TITLE_OBVOLOR_EXPORTREPORT_MBASEVER]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:TITLE_OBVOLOR_EXPORTREPORT_MBASEVER", "Select Version Compatibility ")
		End Get
	End Property
	ReadOnly Property [LABEL_OBVOLOR_EXPORTREPORT_MBASEVER]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:LABEL_OBVOLOR_EXPORTREPORT_MBASEVER", "Please select the Metabase Version that you would like the export file to be compatible with")
		End Get
	End Property
	''' <summary>
	''' The key is MSG_OBVOLOR_NEW_CONTAINER_NAME, not the property name. Translation entries must
	''' match the key string, not the property.
	''' </summary>
	ReadOnly Property [MSGBOX_NEW_CONTAINER_NAME]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_OBVOLOR_NEW_CONTAINER_NAME", "Please specify a new name for the container")
		End Get
	End Property
	''' <summary>
	''' The key MSG_TITLE_OBVOLOR_NEW_CONTAINER_NAME likewise differs from the property name.
	''' </summary>
	ReadOnly Property [MSGBOX_TITLE_NEW_CONTAINER_NAME]() As String
		Get
			Return GetValue("OBVOLOR.PLRepOut:MSG_TITLE_OBVOLOR_NEW_CONTAINER_NAME", "Name the Container")
		End Get
	End Property

	''' <summary>
	''' Uses a MESSAGE: prefix instead of OBVOLOR. No argument is passed, so the %1 in the fallback
	''' is returned unfilled, and filling it falls to the caller.
	''' </summary>
	ReadOnly Property NO_ROLE_MEMBERSHIP() As String
		Get
			Return GetValue("MESSAGE:NO_ROLE_MEMBERSHIP", "The Login you have specified has not been assigned to a Role. Please contact your %1 Administrator.")
		End Get
	End Property
	''' <summary>
	''' The fallback contains %1 three times, and all three are returned unfilled because no
	''' argument is passed here.
	''' </summary>
	ReadOnly Property NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING() As String
		Get
			Return GetValue("MESSAGE:NO_ROLE_MEMBERSHIP_SIMPLY_ACCOUNTING", "You do not have the rights to access %1.  Please contact your system administrator to set up your rights and permissions." & vbCrLf & vbCrLf & "Please note user rights and permissions for %1 need to be set up in %1, and not in Simply Accounting.")
		End Get
	End Property
	''' <summary>
	''' Central lookup behind every property. Code is the collection key, and EngString is returned
	''' when the key has no entry. StringArgs is either one value or an array, and element i fills
	''' marker %(i+1).
	''' </summary>
	Function GetValue(ByVal Code As String, ByVal EngString As String, Optional ByVal StringArgs As Object = Nothing) As String
		Dim mstrRet As String

		' Presence is checked first because indexing a Collection with a missing key raises an
		' error. The fallback path avoids that.
		If IsInObjectCollection(mclnRes, Code) Then
			' The entry's Value is read late-bound and becomes the returned String. Collection
			' keys match the whole Code string, including its prefix.
			mstrRet = mclnRes(Code).Value
		Else
			mstrRet = EngString
		End If

		' With no arguments the text is returned as found, and any %n markers in it stay
		' untouched.
		If Not IsNothing(StringArgs) Then
			Dim stri As Integer

			' A single value is wrapped in a one-element array so the loop handles one and many
			' arguments alike. A string is not an array, so "abc" becomes {"abc"} rather than
			' being split.
			If Not IsArray(StringArgs) Then
				StringArgs = New Object() {StringArgs}
			End If

			' The array's own bounds are used. Because + binds tighter than &, the marker is "%"
			' followed by stri + 1. For {"a.xls", "64"}, pass 0 replaces "%1" and pass 1 replaces
			' "%2".
			For stri = LBound(StringArgs) To UBound(StringArgs)
				' Replace changes every occurrence of the marker. Argument text is inserted as it
				' is, so if it contains a later marker such as %2, the next pass replaces that
				' marker too.
				mstrRet = Replace(mstrRet, "%" & stri + 1, StringArgs(stri))
			Next
		End If

		Return mstrRet
	End Function
End Class
