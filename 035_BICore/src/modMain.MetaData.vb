' Handles metadata sets: each is a folder holding an EVDAVIA.SVD database and a Templates folder.
' CreateOrSelectMetaData asks whether to create or open a set. Creating one reads the template
' types from ReadMetaDataINI and hands the choice to CreateMetaDataSet. Opening one checks the
' folder and calls ConnectGDATA. Both paths leave the set's path in GSesh and rebuild the shared
' GData object. The module also chains config metabase upgrades, checks the build against the
' SVD's solution, offers workstation updates and forwards progress calls.
Option Strict Off
Option Explicit On
Imports System.IO
Imports ADODB
Imports ADOR
Imports ObvoLor


Partial Module modMain

	''' <summary>
	''' Each test calls GetConfigMetabaseVersion again, so if UpdateMetabase moves the version on,
	''' one call applies the scripts in turn: a config at 6.7.2 would run every step through the one
	''' for 6.7.8. The tests must stay in ascending order for this chaining to work.
	''' </summary>
	Public Sub UpgradeConfigMetabase()
		
		' Any error from an upgrade step goes straight to the caller, and no later step runs.
		On Error GoTo 0
		
		If GetConfigMetabaseVersion = "6.7.2" Then UpdateMetabase("RES:10673", False, True, ConfigData)
		If GetConfigMetabaseVersion = "6.7.3" Then UpdateMetabase("RES:10674", False, True, ConfigData)
		If GetConfigMetabaseVersion = "6.7.4" Then UpdateMetabase("RES:10675", False, True, ConfigData)
		If GetConfigMetabaseVersion = "6.7.5" Then UpdateMetabase("RES:10676", False, True, ConfigData)
		If GetConfigMetabaseVersion = "6.7.6" Then UpdateMetabase("RES:10677", False, True, ConfigData)
		If GetConfigMetabaseVersion = "6.7.7" Then UpdateMetabase("RES:10678", False, True, ConfigData)
		If GetConfigMetabaseVersion = "6.7.8" Then UpdateMetabase("RES:10679", False, True, ConfigData)
		
	End Sub
	
	''' <summary>
	''' Returns its argument as it is.
	''' </summary>
	Private Function CastVariantToObject(ByVal vX As Object) As Object
		CastVariantToObject = vX
	End Function
	
	''' <summary>
	''' Ends in one of three ways: a new set is built through CreateMetaDataSet, an existing set is
	''' opened through ConnectGDATA, or USER_CANCELLED is raised. Here i is 0 for create, 1 for
	''' select and -1 for a cancelled chooser.
	''' </summary>
	Public Sub CreateOrSelectMetaData(Optional ByVal MetaDataID As Integer = - 1, Optional ByVal NewMetaDataPath As String = "", Optional ByVal SelectOption As Integer = - 1, Optional ByVal PromptPath As Boolean = True)
		
		Dim i As Integer
		Dim id As Integer
		Dim Name As String
		Dim MetaDataList As Object
		Dim MetaSet As PLLIB.IBrowsable
		Dim ListOFIDs As Object
		Dim ListOFNames As Object
		Dim MetaDataPath As String
		Dim UserPath As String
		Dim SVDPath As String
		Dim XLTPath As String
		Dim UserSourcePath As Object
		Dim SVDName As String
		Dim XLTName As String
		
		' Only -1 shows the chooser; a caller can pass 0 or 1 to skip it.
		If SelectOption = - 1 Then
			i = UserSelectOption(New Integer(){ 0, 1}, New String(){ GLOB.AXLentAdmin.GetLabel("REPOS_CREATE_NEW"), GLOB.AXLentAdmin.GetLabel("REPOS_SEL_EXIST")}, GLOB.AXLentAdmin.GetLabel("REPOS_CREATE_OR_SEL"), GLOB.AXLentAdmin.GetLabel("REPOS_PROMPT"), "", "OK", "Cancel")
		Else
			' With -2 the choice follows from the folder contents: an existing evdavia.svd means
			' select, otherwise create. The path is joined without WrapPath, so it must already
			' end in a separator.
			If SelectOption = - 2 Then
				If DoesFileExist(NewMetaDataPath + "evdavia.svd") Then
					i = 1
				Else
					i = 0
				End If
			Else
				i = SelectOption
			End If
		End If
		
		If i = 0 Then
			
			' The IDs are the zero-based entry indexes that ReadMetaDataINI assigns, so SSeek(id)
			' below finds the matching INI entry.
			MetaDataList = ReadMetaDataINI
			MetaSet = ArrayToIBrowsable(MetaDataList, New Object(){ "ID", "NAME", "SVD", "XLT"})
			MetaSet.MoveFirst()
			
			' GetRows leaves the cursor at the end of the set, so MoveFirst must run before each
			' column is read. Each 2D result is flattened to a 1D list.
			ListOFIDs = MetaSet.RawData.GetRows(-1, , "ID")
			ListOFIDs = Array2DTo1D(ListOFIDs, - 1)
			MetaSet.MoveFirst()
			
			ListOFNames = MetaSet.RawData.GetRows(-1, , "NAME")
			ListOFNames = Array2DTo1D(ListOFNames, - 1)
			' With a single template type its ID is used without asking; an INI with one entry
			' gives ID 0.
			If Count1DArrayElements(ListOFIDs) > 1 Then
				id = UserSelectOption(ListOFIDs, ListOFNames, GLOB.AXLentAdmin.GetLabel("REPOS_SEL_TYPE"))
			Else
				id = CInt(ListOFIDs(LBound(ListOFIDs)))
			End If
			
			' A negative ID means the type chooser was cancelled.
			If id > - 1 Then
				MetaSet.SSeek(id)
				
				' The loop ends in one of three ways: creation succeeds, a non-duplicate error is
				' raised, or the user declines to pick a folder and Exit Do leads to
				' USER_CANCELLED.
				Do While True
					
					If NewMetaDataPath = "" Then
						' The suggested folder is the application folder plus the type name and "
						' MetaData"; a type named Sales gives "<appdir>\Sales MetaData".
						UserPath = WrapPath(My.Application.Info.DirectoryPath) & MetaSet.RawData.Fields("Name").Value & " MetaData"
					Else
						UserPath = NewMetaDataPath
					End If
					
					Name = CStr(MetaSet.RawData.Fields("Name").Value)
					
					' The folder dialog returns an array holding its single selection. Any other
					' result is taken as an empty path and handled as a cancel below.
					If NewMetaDataPath = "" Or PromptPath Then
						UserSourcePath = UserSelectMultiple(Nothing, False, enumSelectMode.eSingleRecord, GLOB.AXLentAdmin.GetLabel("REPOS_SEL_PATH"), Nothing, Nothing, Nothing, 0, UserPath, Nothing, "[Null]", GLOB.AXLentAdmin.GetLabel("REPOS_FOLDER_BROWSE"), LookupButtonMode.eLookupCombo, -1, -1, "Name", True, False, Nothing, Nothing, False, -1, Nothing)
						Application.DoEvents()
						If IsArray(UserSourcePath) Then
							MetaDataPath = UserSourcePath(0)
						Else
							MetaDataPath = ""
						End If
					Else
						MetaDataPath = NewMetaDataPath
					End If
					
					MetaDataPath = Trim(MetaDataPath)
					' The SVD and XLT values from the INI are relative to the application folder,
					' and they become the cab sources for CreateMetaDataSet.
					SVDPath = WrapPath(My.Application.Info.DirectoryPath) & MetaSet.RawData.Fields("SVD").Value
					XLTPath = WrapPath(My.Application.Info.DirectoryPath) & MetaSet.RawData.Fields("XLT").Value
					
					If Len(MetaDataPath) > 0 Then
						On Error Resume Next
						CreateMetaDataSet(MetaDataPath, SVDPath, XLTPath, Name)
						' An already-existing set is reported and the loop prompts again, or is
						' re-raised when no prompt is shown. Any
						' other error is re-raised, and success leaves through CleanUp.
						If Err.Number <> 0 Then
							PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)
							If Err.Number = GLOB.AXLentAdmin.Errors.Item("METADATA_ALREADY_EXISTS").Number Then
								On Error GoTo 0
								If NewMetaDataPath <> "" And Not PromptPath Then PopError(CError.RaiseActions.eRaiseAndClear)
							Else
								On Error GoTo 0
								PopError(CError.RaiseActions.eRaiseAndClear)
								GoTo CleanUp
							End If
						Else
							On Error GoTo 0
							GoTo CleanUp
						End If
					Else
						' An empty path asks whether to choose again; any answer but Yes ends in
						' USER_CANCELLED.
						If GLOB.AXLentAdmin.AskYesNoQuestion("METADATA_PATH_NOT_SELECTED") <> MsgBoxResult.Yes Then
							Exit Do
						End If
					End If
				Loop 
				
				GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
CleanUp: 
				
			Else
				GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
			End If 
			
		Else
			If i = 1 Then
				
				' Declining a retry for a folder without the SVD or templates leaves through
				' CleanUp2 without raising. Declining after an empty path raises USER_CANCELLED
				' instead.
				Do While True
					
					If NewMetaDataPath = "" Or PromptPath Then
						MetaDataPath = GetUserSelectPath(GLOB.AXLentAdmin.GetLabel("REPOS_SEL_FOLDER"), 0, eBIF.eBIF_ReturnFullPath, True)
					Else
						MetaDataPath = NewMetaDataPath
					End If
					
					MetaDataPath = Trim(MetaDataPath)
					
					If Len(MetaDataPath) > 0 Then
						SVDName = WrapPath(MetaDataPath) + "EVDAVIA.SVD"
						XLTName = WrapPath(MetaDataPath) + "TEMPLATES\"
						If Not DoesFileExist(SVDName) Or Not DoesFileExist(XLTName + "..") Then
							If GLOB.AXLentAdmin.AskYesNoQuestion("RETRY_SELECT_METADATA_PATH") <> MsgBoxResult.Yes Then
								GoTo CleanUp2
							End If
						Else
							ConnectGDATA(SVDName)
							If Not (IsAllarixBI()) Then GData = New CData
							GoTo CleanUp2
						End If
					Else
						If GLOB.AXLentAdmin.AskYesNoQuestion("METADATA_PATH_NOT_SELECTED") <> MsgBoxResult.Yes Then
							Exit Do
						End If
					End If
				Loop 
				
				GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
CleanUp2: 
				
			Else
				' Only -1 raises here; any other value falls through and does nothing.
				If i = - 1 Then
					GLOB.AXLentAdmin.Errors.Item("USER_CANCELLED").RaiseMe()
				End If
			End If
		End If
		
	End Sub
	Public Sub CreateOrSelectMetaDataII(Optional ByVal MetaDataID As Integer = - 1, Optional ByVal NewMetaDataPath As String = "", Optional ByVal SelectOption As Integer = - 1, Optional ByVal PromptPath As Boolean = True)
	End Sub
	
	''' <summary>
	''' Points the session at an existing SVD file and rebuilds GData. The session keys are set
	''' before the new CData is created and given its connection string.
	''' </summary>
	Public Sub ConnectGDATA(ByVal SVDPath As String)
		
		GSesh.Item("Conn") = SVDPath
		' ServerPath is the SVD's folder with a trailing separator, for example
		' "C:\Data\EVDAVIA.SVD" gives "C:\Data\".
		GSesh.Item("ServerPath") = WrapPath(StripPathFromFile(SVDPath))
		If Not IsAllarixBI() And Not IsBICore() Then GAPP.SaveSetting("Conn", SVDPath, "Publisher")
		
		GData = New CData
		If gblnTracing Then TraceLogMsg("Setting Connection String", "CALL ROUTINE")
		GData.ConnectionString = SVDConn
		
		If Not IsBICore() Then
			If gblnTracing Then TraceLogMsg("UpdateRKLMDBPath (True)", "CALL ROUTINE")
			UpdateRKLMDBPath(True)
		End If
		
	End Sub
	
	''' <summary>
	''' Builds a new set in NewMetaDataPath in this order: expand the SVD cab, expand the optional
	''' templates cab, repoint the session and GData, then copy the Company row and the first
	''' Licence row from the last connected set. The copy runs inside one transaction.
	''' </summary>
	Public Sub CreateMetaDataSet(ByVal NewMetaDataPath As String, ByVal MetaDataCab As String, ByVal TemplatesCab As String, ByVal MetaDataName As String)
		
		Dim rsTransactions As ADODB.Recordset
		Dim rsMaster As ADODB.Recordset
		Dim NewSVDPath As String
		Dim NewXLTPath As String
		Dim ExpandAppPath As String
		Dim MetaDataToUnload As String
		Dim GDATAMetaTran As CData
		Dim GDATAMetaMaster As CData
		Dim lngField As Integer
		
		' For a missing folder, write access is checked on its parent. The trailing backslash is
		' dropped first so the strip yields the parent: "D:\Repo\New\" becomes "D:\Repo\New" and
		' then "D:\Repo\".
		If Not Directory.Exists(NewMetaDataPath) Then
			Dim NewMetaDataFolderName As String = IIf(Right(NewMetaDataPath, 1) = "\", Left(NewMetaDataPath, Len(NewMetaDataPath) - 1), NewMetaDataPath)
			NewMetaDataFolderName = StripPathFromFile(NewMetaDataFolderName)
			If Not ReadWriteFolderAccess(NewMetaDataFolderName) Then GLOB.AXLentAdmin.Errors.Item("METADATA_CREATE_FOLDER_PERMISSION_ERROR").RaiseMe(StripPathFromFile(NewMetaDataPath))
			CreateFolder(NewMetaDataPath)
		End If
		NewSVDPath = WrapPath(NewMetaDataPath) + "EVDAVIA.SVD"
		NewXLTPath = WrapPath(NewMetaDataPath) + "TEMPLATES\"
		
		' CreateOrSelectMetaData catches METADATA_ALREADY_EXISTS and asks for another folder.
		If DoesFileExist(NewSVDPath) Then
			GLOB.AXLentAdmin.Errors.Item("METADATA_ALREADY_EXISTS").RaiseMe()
		Else
			If Directory.Exists(NewXLTPath) Then
				GLOB.AXLentAdmin.Errors.Item("TEMPLATES_FOLDER_ALREADY_EXISTS").RaiseMe(New Object(){ NewXLTPath})
			Else
				If Not ReadWriteFolderAccess(NewMetaDataPath) Then GLOB.AXLentAdmin.Errors.Item("METADATA_CREATE_PERMISSION_ERROR").RaiseMe(NewMetaDataPath)
				' No separator is added, so UpdateRepositoryPath must already end in one.
				ExpandAppPath = GSesh("UpdateRepositoryPath") & "expand.exe"
				' The templates path is rebuilt without its trailing backslash to serve as the
				' folder to create and the target for expansion.
				NewXLTPath = WrapPath(NewMetaDataPath) + "Templates"
				
				If gblnTracing Then TraceLogMsg("Check Exists : " + MetaDataCab, "CALL ROUTINE")
				' All inputs are checked before anything is expanded. The templates cab is
				' optional and skipped when empty.
				DoesFileExist(MetaDataCab, True)
				If Len(TemplatesCab) > 0 Then
					If gblnTracing Then TraceLogMsg("Check Exists : " + TemplatesCab, "CALL ROUTINE")
					DoesFileExist(TemplatesCab, True)
				End If
				If gblnTracing Then TraceLogMsg("Check Exists : " + ExpandAppPath, "CALL ROUTINE")
				DoesFileExist(ExpandAppPath, True)
				
				Dim UnCompress As New ObvoLor.PLExpand()
				UnCompress.ExpandCAB(ExpandAppPath, MetaDataCab, NewSVDPath, False)
				
				If gblnTracing Then TraceLogMsg("Creating Folder : " + NewXLTPath, "CALL ROUTINE")
				CreateFolder(NewXLTPath)
				If Len(TemplatesCab) > 0 Then
					If gblnTracing Then
						TraceLogMsg("Expanding CAB : " + TemplatesCab + " to [" + NewXLTPath + "]", "CALL ROUTINE")
					End If
					UnCompress.ExpandCAB(ExpandAppPath, TemplatesCab, NewXLTPath, True)
				End If
				
				GSesh.Item("Conn") = NewSVDPath
				GSesh.Item("ServerPath") = WrapPath(StripPathFromFile(CStr(GSesh.Item("Conn")) ))
				' The Publisher setting is written only outside AllarixBI and BICore.
				If Not IsAllarixBI() And Not IsBICore() Then GAPP.SaveSetting("Conn", CStr(GSesh("Conn")), "Publisher")
				
				GSesh.Item("CurrMetaDataName") = MetaDataName
				
				GData = New CData
				
				If gblnTracing Then TraceLogMsg("Setting Connection String", "CALL ROUTINE")
				GData.ConnectionString = SVDConn
				
				If Not IsBICore() Then
					If gblnTracing Then TraceLogMsg("UpdateRKLMDBPath (True)", "CALL ROUTINE")
					UpdateRKLMDBPath(True)
				End If
				
				GData = New CData
				
				' From here any error goes to CleanUp, which rolls back the copy transaction if it
				' was opened and re-raises.
				On Error GoTo CleanUp
				
				Dim useslicense As Boolean
				
				' Licence data is copied for non-BICore products always. Under BICore it is copied
				' only when an integrator exists and uses Evdavia licensing.
				If IsBICore Then
					If GIntegrator Is Nothing Then
						useslicense = False
					Else
						If GIntegrator.Licensing.UsesEvdaviaLicensing Then
							useslicense = True
						Else
							useslicense = False
						End If
					End If
				Else
					useslicense = True
				End If
				'copies company into metadataset
				MetaDataToUnload = GAPP("LastConn", "Publisher")
				' An empty LastConn setting means there is no earlier set to copy from.
				If MetaDataToUnload <> "" And useslicense Then
					GDATAMetaMaster = New CData
					GDATAMetaMaster.ConnectionString = SVDConn(MetaDataToUnload)
					GDATAMetaTran = New CData
					GDATAMetaTran.ConnectionString = SVDConn
					
					' The transaction covers only the new set's connection; the earlier set is
					' only read.
					GDATAMetaTran.Connection.BeginTrans()
					rsTransactions = CType(GDATAMetaMaster.GetDataRecordset("SELECT * FROM Company"), ADODB.Recordset)
					rsMaster = CType(GDATAMetaTran.GetUpdateableRecordset("SELECT * FROM Company"), ADODB.Recordset)
					With rsMaster
						' The new set's current Company row is overwritten in place, with no
						' AddNew, so the expanded SVD must already hold a row. Resume Next skips
						' columns that are missing from the source or cannot be written.
						On Error Resume Next
						For lngField = 0 To .Fields.Count - 1
							.Fields(lngField).Value = rsTransactions.Fields(.Fields(lngField).Name).Value
						Next 
						On Error GoTo CleanUp
						.Update()
					End With
					rsTransactions.Close()
					rsMaster.Close()
					
					' Only the first Licence row is copied, and it is added as a new row. The id
					' column is skipped so the new database assigns its own key.
					rsTransactions = CType(GDATAMetaMaster.GetDataRecordset("SELECT TOP 1 * FROM Licence"), ADODB.Recordset)
					rsMaster = CType(GDATAMetaTran.GetUpdateableRecordset("SELECT TOP 1 * FROM Licence"), ADODB.Recordset)
					With rsMaster
						If rsTransactions.RecordCount > 0 Then
							.AddNew()
							On Error Resume Next
							For lngField = 0 To .Fields.Count - 1
								If .Fields(lngField).Name <> "id" Then
									.Fields(lngField).Value = rsTransactions.Fields(.Fields(lngField).Name).Value
								End If
							Next 
							On Error GoTo CleanUp
							.Update()
						End If
					End With
					GDATAMetaTran.Connection.CommitTrans()
					
					rsTransactions.Close()
					rsMaster.Close()
					rsTransactions = Nothing
					rsMaster = Nothing
					GDATAMetaMaster = Nothing
					GDATAMetaTran = Nothing
				End If
			End If
		End If
		
		' This is the normal exit; CleanUp is reached only through an error.
		rsTransactions = Nothing
		rsMaster = Nothing
		Exit Sub
CleanUp: 
		PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext)
		' A rollback happens only when the copy's connection object exists; errors before the copy
		' leave it Nothing.
		If Not GDATAMetaTran Is Nothing Then GDATAMetaTran.Connection.RollbackTrans()
		GDATAMetaMaster = Nothing
		GDATAMetaTran = Nothing
		PopError(CError.RaiseActions.eRaiseAndClear)
		
	End Sub
	
	''' <summary>
	''' Returns a 4 x n array with one column per INI entry: the index, then Name, SVD and XLT.
	''' Entries are read as numbers 1, 2, ... until the first empty Name, so with Name set for 1 and
	''' 2 the result has columns 0 and 1.
	''' </summary>
	Public Function ReadMetaDataINI() As Object
		
		Dim Ini As CControl
		Dim IniName As String
		Dim MetaData As Object
		Dim entryIndex As Short
		Dim MetaName As String
		
		Ini = New CControl
		IniName = WrapPath(My.Application.Info.DirectoryPath) + "METADATA.INI"
		
		If Not DoesFileExist(IniName) Then
			GLOB.CControl.Errors.Item("NO_INI_FILE").RaiseMe(IniName)
			Exit Function
		End If
		
		Ini.ININame = IniName
		' With no entries this single empty column is what the caller gets back.
		MetaData = New Object(3, 0){}
		
		' The non-empty seed makes the loop body run at least once.
		MetaName = "test"
		entryIndex = 0
		Do While MetaName <> ""
			MetaName = Ini("Name", entryIndex + 1)
			If MetaName <> "" Then
				' ReDim Preserve can only grow the last dimension, which is why entries are stored
				' as columns.
				ReDim Preserve MetaData(3, entryIndex)
				MetaData(0, entryIndex) = entryIndex
				MetaData(1, entryIndex) = MetaName
				MetaData(2, entryIndex) = Ini("SVD", entryIndex + 1)
				MetaData(3, entryIndex) = Ini("XLT", entryIndex + 1)
				entryIndex = entryIndex + 1
			End If
		Loop 
		
		ReadMetaDataINI = MetaData
		
	End Function
	
	Public Function Is_CICS_Build() As Boolean
		' The title must match exactly.
		Return My.Application.Info.Title = "EvdaviaCICS"
	End Function
	
	''' <summary>
	''' Raises only when the SVD's solution is CICS and the running build is not; every other
	''' solution passes.
	''' </summary>
	Public Sub AssertSolutionBuildCorrectForSVD()
		If GetOEMSolutionID = sApplications.eCICS Then
			If Not Is_CICS_Build() Then
				GLOB.AXLentAdmin.Errors.Item("BUILD_INCOMPATIBLE_WITH_SVD").RaiseMe(New Object(){ "CICS"})
			Else
				'happy days, they are the same
			End If
		End If
	End Sub
	
	Private Sub UpdateClientIfRequired(ByRef oRoot As PLLIB.IBrowsable)
		
		'PROCESS:   Check the workstation update version against the version on file.
		'           If older, offer to update the workstation.
		
		If ProductUsesEvdaviaUpdateSystem() Then
			
			Dim ClientUpdate As Date
			Dim ServerUpdate As Date
			
			' Both settings must hold dates that CDate can parse; the workstation is offered an
			' update only when its last update is older than the last download.
			ClientUpdate = CDate(GetClientSetting("LastClientUpdate"))
			ServerUpdate = CDate(GAPP("LastDownloadDate", "UPDATE"))
			
			If ClientUpdate < ServerUpdate Then
				If MsgBox(GLOB.AXLentAdmin.GetLabel("SOFT_UPDATES_AVAILABLE"), MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Update Workstation") = MsgBoxResult.Yes Then
					XCast.CastXRoot(oRoot).UpdateLibraries()
				End If
			End If
		End If
		
	End Sub
	''' <summary>
	''' Forwards every argument unchanged to ProgressHelper.
	''' </summary>
	Public Sub ShowSimpleProgress(ByVal value As Integer, ByVal Max As Integer, ByVal Min As Integer, ByVal Title As String, Optional ByVal MarqueStyle As Boolean = False)
		
		Call ProgressHelper.ShowSimpleProgress(value, Max, Min, Title, MarqueStyle)
		
	End Sub
	
End Module
