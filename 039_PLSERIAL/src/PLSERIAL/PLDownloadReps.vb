' Lists the downloadable report files of one pack from a web service page and exposes them as a
' browsable node whose "Download" custom method fetches a selected file, installs it and imports
' it. Refresh must run before the record-reading members, because it fills the recordset they read
' and filters it to the parent's pack. The parent must be a PLDownloader, which supplies the
' company, OEM key, template path and absolute-pathing flag. Download authenticates, retrieves the
' compressed file, expands it with EXPAND.EXE from the update repository, and swaps it into place
' with a step log that can be rolled back. It then imports the result through PLRepOut and reports
' progress on the message board, which it closes at the end.
Imports PLLIB
Imports ADODB
Imports VB = Microsoft.VisualBasic


Namespace PLSERIAL
''' <summary>
''' Browsable node for one pack's report downloads; most members read rstData directly, so they
''' raise until Refresh has filled it.
''' </summary>
Public Class PLDownloadReps
    Implements IBrowsable
    Implements IDescribable
    Implements IDisplay
    Implements ITrace
    Implements ISnapDetails
    Implements IEditable
    Implements ICustomMethods
    Implements IMessageBoard
    Implements ISignalUI

    ''' <summary>
    ''' Every query parameter sent to the web service passes through modScrambler.Scramble with this
    ''' key.
    ''' </summary>
    Private Const SCRAMBLE_KEY As String = "SCRAMBLE_KEY_PLACEHOLDER"

    Private moMessageBoard As Object
    Private moUI As Object

    ''' <summary>
    ''' Replaced by each Refresh; SSeek clears its pack filter until the next Refresh.
    ''' </summary>
    Private rstData As ADODB.Recordset
    Private moParent As IBrowsable
    Private moChildren As IBrowsable
    Private mlngExplorerLevel As Integer
    Private mblnDebugging As Boolean
    ''' <summary>
    ''' Set through ISnapDetails.INIFile and read by msub_AssertReady only while the repository path
    ''' is still empty.
    ''' </summary>
    Private mstrINI As String
    Public AppVersionEXE As String
    ''' <summary>
    ''' Folder that receives EXPAND.EXE lookups and the installed import file; file names are
    ''' appended to it directly, so a value set through UpdateRepository is used exactly as given.
    ''' </summary>
    Private mstrUpdateRepository As String
    Private mstrTemplatePath As String
    Public CommunityID As Integer

    ''' <summary>
    ''' Page queried by GetData and GetBinaryFile; Authenticate uses its own fixed page instead.
    ''' </summary>
    Private mstrWebServicePage As String
    ''' <summary>
    ''' When set, Download skips the password lookup and the Authenticate call.
    ''' </summary>
    Private mblnByPassAuthenticate As Boolean

    ''' <summary>
    ''' Sets the defaults for debugging, service page and authentication bypass; New calls it.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mblnDebugging = False
        mstrWebServicePage = "pipeline_community_qry.asp"
        mblnByPassAuthenticate = False
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Errors are ignored so that closing the recordset during finalization cannot raise.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        rstData = Nothing
    End Sub

#Region " PLLIB Implementation "

#Region " IBrowsable Implementation "

    ''' <summary>
    ''' Only the name "CLSID" (any case, because of UCase) yields a value; every other name falls
    ''' through and returns Nothing.
    ''' </summary>
    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
        Get
            Select Case UCase(Name)
                Case "CLSID" : Return My.Application.Info.AssemblyName & "." & TypeName(Me)
            End Select
        End Get
    End Property

    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
        Get
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property

    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get
            IBrowsable_Children = moChildren
        End Get
    End Property

    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            IBrowsable_EOF = rstData.EOF
        End Get
    End Property

    Private ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            ' Reading a field needs a current record, so at BOF or EOF the ADO field access
            ' raises.
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    Private Property Level() As Integer Implements IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property


    Private ReadOnly Property Name() As String Implements IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' True only when both flags are set, which means the recordset, or its current filter,
            ' holds no rows.
            IBrowsable_NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    Private Property Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property

    Private ReadOnly Property IBrowsable_RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            IBrowsable_RawData = rstData
        End Get
    End Property

    Private ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            TypeKEY = "DownloadRep"
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
        Get
            IBrowsable_TypeName = "DownloadRep"
        End Get
    End Property

    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub

    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub

    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub

    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
        ' not relevant to this.
    End Sub

    ''' <summary>
    ''' Level comes from the parent, the old recordset is closed, then a fresh one is fetched.
    ''' GetData reads Parent.ID and CastParent.Company, so a PLDownloader parent is needed for the
    ''' fetch. Example: a parent whose ID is 42 leaves the filter " pack_id = 42".
    ''' </summary>
    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        If Not moParent Is Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        Me.msub_AssertReady()

        rstData = GetData()

        If Not moParent Is Nothing Then
            rstData.Filter = " pack_id = " & moParent.ID
        End If
    End Sub

    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
        ' The filter is cleared so Find can reach rows outside the parent's pack. It stays cleared
        ' until the next Refresh. Find searches from the current row, so MoveFirst makes it cover
        ' the whole set. With no rows at all the ID is not found.
        rstData.Filter = FilterGroupEnum.adFilterNone
        If rstData.BOF And rstData.EOF Then Return False
        rstData.MoveFirst()
        rstData.Find(" ID = " & ID)
        ' Find stops at EOF when nothing matches; otherwise the matching row becomes current, so
        ' ID and Name then describe it.
        IBrowsable_SSeek = Not rstData.EOF
    End Function

#End Region

#Region " ICustomMethods Implementation "

    ''' <summary>
    ''' Only "Download" is dispatched; any other name raises an error with vbObjectError as its
    ''' number.
    ''' </summary>
    Private Sub ICustomMethods_ExecMethod(ByVal Name As Object) Implements ICustomMethods.ExecMethod

        Select Case Name

            Case "Download"
                Me.Download()

            Case Else
                Err.Raise(vbObjectError, "PLDownLoadReps.ExecMethod", "Unsupported Custom Method " & Name & ".")

        End Select
    End Sub

#End Region

#Region " GetData Implementation "

    Private Function GetData() As ADODB.Recordset


        Dim _strSQL As String


        ' Builds the query string for the listing request. Command, company, fixed password,
        ' CommunityID and parent pack ID are each scrambled separately before being joined with
        ' "&".
        _strSQL = "Cmd=" & modScrambler.Scramble("RepDownloads", SCRAMBLE_KEY, False) & _
               "&OperatorCode=" & modScrambler.Scramble(CastParent.Company, SCRAMBLE_KEY, False) & _
               "&Password=" & modScrambler.Scramble("__", SCRAMBLE_KEY, False) & _
               "&CommunityID=" & modScrambler.Scramble(CommunityID, SCRAMBLE_KEY, False) & _
               "&PackID=" & modScrambler.Scramble(Me.Parent.ID, SCRAMBLE_KEY, False)


        ' The OEM key is added only when it is a non-empty string.
        If CastParent.OEMKey > "" Then
            _strSQL = _strSQL & "&OEMKey=" & modScrambler.Scramble(CastParent.OEMKey, SCRAMBLE_KEY, False)
        End If

        If gblnTracingOn Then
            TraceMessage("Community GetData: " & mstrWebServicePage & "?" & _strSQL)
        End If

        With ASPStub()
            ' The string response is taken as a recordset, which Refresh then filters.
            GetData = .Query(mstrWebServicePage, _strSQL, "", True, False, mblnDebugging, InetCtlsObjects.DataTypeConstants.icString)
        End With

    End Function

#End Region

#Region " IEditable Implementation "

    Private Sub IEditable_Update(ByVal Fields As VB.Collection) Implements IEditable.Update
        ' Field updates are handed to the shared update helper with this node as the target.
        Call msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
    End Sub

#End Region

#Region " ISnapDetails Implementation "


    Private Sub ISnapDetails_AutoRun() Implements ISnapDetails.AutoRun
        ' NOT SUPPORTED
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' Resolves the repository from the INI section UPDATE, key LIBPATH, but only while it is
    ''' empty. The template path is re-read from the parent on every call. Raises REGSVR32_MISSING
    ''' when EXPAND.EXE is not in the repository, so Refresh and Download stop before any network
    ''' call.
    ''' </summary>
    Private Sub msub_AssertReady()

        If mstrUpdateRepository <= "" Then
            mstrUpdateRepository = WrapPath(GetINIString("UPDATE", "LIBPATH", mstrINI))
        End If

        mstrTemplatePath = ParentNode.TemplatePath

        If Not DoesFileExist(mstrUpdateRepository & "EXPAND.EXE", False) Then
            GLOB.AXLentAdmin.Errors("REGSVR32_MISSING").RaiseMe(New Object() {mstrUpdateRepository & "EXPAND.EXE"})
        End If

        ASPStub()

    End Sub

    Public WriteOnly Property UpdateRepository() As String
        Set(ByVal Value As String)
            mstrUpdateRepository = Value
        End Set
    End Property

    Public WriteOnly Property WebServicePage() As String
        Set(ByVal Value As String)
            mstrWebServicePage = Value
        End Set
    End Property

    Public WriteOnly Property ByPassAuthenticate() As Boolean
        Set(ByVal Value As Boolean)
            mblnByPassAuthenticate = Value
        End Set
    End Property

    ''' <summary>
    ''' The implicit conversion from IBrowsable to PLDownloader raises if the parent is of any other
    ''' type; CastParent depends on the same rule.
    ''' </summary>
    Public ReadOnly Property ParentNode() As PLDownloader
        Get
            ParentNode = moParent
        End Get
    End Property

    Private ReadOnly Property CastParent() As PLDownloader
        Get
            CastParent = moParent
        End Get
    End Property
#Region " IDescribable Implementation "

    ''' <summary>
    ''' This getter and the other empty ones below return the default value of their type.
    ''' </summary>
    Private ReadOnly Property IDescribable_Description() As Object Implements IDescribable.Description
        Get

        End Get
    End Property

    Private ReadOnly Property IDescribable_Explain() As Object Implements IDescribable.Explain
        Get

        End Get
    End Property

    Private ReadOnly Property IDescribable_Help() As Object Implements IDescribable.Help
        Get

        End Get

    End Property

#End Region

#Region " IDisplay Implementation "

    Private ReadOnly Property IDisplay_LargeIcon() As stdole.StdPicture Implements IDisplay.LargeIcon
        Get

        End Get
    End Property

    Private ReadOnly Property IDisplay_Preview() As stdole.StdPicture Implements IDisplay.Preview
        Get

        End Get
    End Property

    Private ReadOnly Property IDisplay_SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
        Get
            ' Looks up the icon by TypeKEY, that is "DownloadRep".
            Return modIBrowsableExtensions.TryGetIcon(TypeKEY)
        End Get
    End Property

#End Region

#Region " ICustomMethods Implementation "

    Private ReadOnly Property ICustomMethods_MethodCallList() As Object Implements ICustomMethods.MethodCallList
        Get
            ' The single entry must match the case handled in ICustomMethods_ExecMethod.
            Return New Object() {"Download"}
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_MethodDescList() As Object Implements ICustomMethods.MethodDescList
        Get
            Return New Object() {"Download"}
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_Methods(ByVal Key As String) As stdole.StdPicture Implements ICustomMethods.Item
        Get
            ' Converts the icon for the given key to an OLE picture for the toolbar.
            Return AxHostConverter.ImageToPictureDisp(modIBrowsableExtensions.TryGetIcon(Key).ToBitmap)
        End Get
    End Property

    Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
        Get
            Return True
        End Get
    End Property

#End Region

#Region " IEditable Implementation "

    ''' <summary>
    ''' Builds the edit-field collection keyed by field name. Only the description is shown and the
    ''' preview URL is launchable; the other fields are hidden. The "Download" entry uses the Custom
    ''' edit method, which pairs with the custom method of the same name.
    ''' </summary>
    Private ReadOnly Property IEditable_EditFields() As VB.Collection Implements IEditable.EditFields
        Get
            Dim colFields As New VB.Collection


            With colFields

                .Add(FieldFactory( _
                                "id", _
                                "Download ID", _
                                3, 100, enumEditMethod.Hidden), _
                            "id", , )

                .Add(FieldFactory( _
                                "pack_lib_id", "File ID", _
                                3, 100, enumEditMethod.Hidden), _
                            "pack_lib_id", , )

                .Add(FieldFactory( _
                               "name", "Name", 200, 255, enumEditMethod.Hidden), _
                           "name", , )

                .Add(FieldFactory( _
                               "extra_3", "Description", 200, 10000, enumEditMethod.Display), _
                           "extra_3", , )

                .Add(FieldFactory( _
                                "extra_1", "Preview URL", 200, 255, enumEditMethod.Launchable), _
                            "extra_1", , )

                .Add(FieldFactory( _
                                "bin_size", "File Size (bytes)", 200, 255, enumEditMethod.Hidden), _
                                "bin_size", , )

                .Add(FieldFactory( _
                                "Download", "Download", 200, 255, enumEditMethod.Custom), _
                            "Download", , )
            End With

            Return colFields

        End Get
    End Property

#Region " ISnapDetails Implementation "

    ''' <summary>
    ''' The ISnapDetails members below that have empty bodies ignore their inputs and return default
    ''' values.
    ''' </summary>
    Private Property ISnapDetails_AutoRunRequested() As Boolean Implements ISnapDetails.AutoRunRequested
        Get

        End Get
        Set(ByVal Value As Boolean)

        End Set
    End Property

    Private ReadOnly Property ISnapDetails_CanClose() As Boolean Implements ISnapDetails.CanClose
        Get

        End Get
    End Property


    Private WriteOnly Property ISnapDetails_ConnectionString() As String Implements ISnapDetails.ConnectionString
        Set(ByVal Value As String)

        End Set

    End Property

    Private ReadOnly Property ISnapDetails_Icon() As System.Drawing.Image Implements ISnapDetails.Icon
        Get

        End Get
    End Property

    Private ReadOnly Property ISnapDetails_Title() As String Implements ISnapDetails.Title
        Get

        End Get
    End Property



    ''' <summary>
    ''' The same flag drives the Query debug argument, the temp paths shown in Download messages,
    ''' and the message box in Authenticate.
    ''' </summary>
    Private Property ITrace_TraceOn() As Boolean Implements ITrace.TraceOn
        Set(ByVal Value As Boolean)
            mblnDebugging = Value
        End Set
        Get
            ITrace_TraceOn = mblnDebugging
        End Get
    End Property

    Private WriteOnly Property ISnapDetails_INIFile() As String Implements ISnapDetails.INIFile
        Set(ByVal Value As String)
            mstrINI = Value
        End Set
    End Property


    ''' <summary>
    ''' Late-bound board; PostMessage and Download call it, so it must be set before Download runs.
    ''' </summary>
    Private Property IMessageBoard_MessageBoard() As Object Implements IMessageBoard.MessageBoard
        Get
            Return moMessageBoard
        End Get
        Set(ByVal Value As Object)
            moMessageBoard = Value
        End Set
    End Property

    Private Property IMessageBoard_MessageBoardType() As eMessageBoardTypes Implements IMessageBoard.MessageBoardType
        Get
            ' The type is fixed; the setter discards its value.
            Return eMessageBoardTypes.ePipeLine
        End Get
        Set(ByVal value As eMessageBoardTypes)

        End Set
    End Property

#End Region

#End Region

    Private Sub Class_Terminate()
        Call Class_Terminate_Renamed()
    End Sub
    ''' <summary>
    ''' Runs the terminate logic, which closes the recordset, before the base finalizer.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Call Class_Terminate()
        MyBase.Finalize()
    End Sub

    ''' <summary>
    ''' Used by TraceMessage and by ImportFile for the company lookup.
    ''' </summary>
    Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
        Get
            Return moUI
        End Get
        Set(ByVal Value As Object)
            moUI = Value
        End Set
    End Property

#Region " Class features "

    ''' <summary>
    ''' Runs the whole download in order: readiness check, authentication, file-name check,
    ''' retrieval, expansion, installation into the repository, temp cleanup, import, removal of the
    ''' import file, and closing the board.
    ''' </summary>
    Public Sub Download()


        Dim _strZippedFile As String
        Dim _strUnzippedFile As String

        Dim _blnAuthenticate As Boolean
        Dim _strPassword As String


        msub_AssertReady()

        PostMessage("Authenticating with Update Server")

        If mblnByPassAuthenticate Then
            _blnAuthenticate = True
        Else
            _strPassword = modSerial.GetPasswordForSystemID()

            If gblnTracingOn Then TraceMessage("SystemPass : (hidden)")

            ' An empty password ends the download silently, after the authenticating message was
            ' already posted.
            If _strPassword = "" Then
                Exit Sub
            End If
            _blnAuthenticate = Authenticate(CastParent.Company, _strPassword)
        End If


        If _blnAuthenticate Then

            ' The name is later joined to the repository path, so names with directory parts are
            ' rejected. Example: "..\x.cab" gives "x.cab" from GetFileName, which differs from the
            ' name and raises.
            If Me.Name = "" OrElse Me.Name = "." OrElse Me.Name = ".." OrElse _
               Me.Name <> System.IO.Path.GetFileName(Me.Name) Then
                Err.Raise(vbObjectError, "PLDownLoadReps.Download", "Invalid file name " & Me.Name & ".")
            End If

            PostMessage("Retrieving " & Me.Name)


            _strZippedFile = Me.GetBinaryFile(Me.Name, Me.ID, CastParent.Company, _strPassword)
            _strUnzippedFile = CreateTempFile("ALX")
            PostMessage("Expanding " & Me.Name & IIf(mblnDebugging, " (" & _strUnzippedFile & ")", ""))

            Call modCompress.Uncompress(mstrUpdateRepository & "EXPAND.EXE", _strZippedFile, _strUnzippedFile, False, "")

            Dim _strImportFile As String
            ' The replace is case-insensitive. Example: "Report.CAB" becomes "Report.alx"; a name
            ' without ".cab" is left unchanged.
            _strImportFile = Replace(Me.Name, ".cab", ".alx", , , CompareMethod.Text)
            PostMessage("Creating Import File " & IIf(mblnDebugging, "(" & _strImportFile & ")", ""))

            ' Copies the expanded temp file into the repository under the import name, backing up
            ' any existing file first.
            Call CarefulFileReplace(_strImportFile, _strUnzippedFile)

            PostMessage("Deleting Temporary file " & IIf(mblnDebugging, "(" & _strZippedFile & ")", ""))
            Call Kill(_strZippedFile)

            PostMessage("Deleting Temporary file " & IIf(mblnDebugging, "(" & _strUnzippedFile & ")", ""))
            Call Kill(_strUnzippedFile)

            PostMessage("")
            PostMessage("File Download Completed.")
            PostMessage("")
            PostMessage("Initiating File Import.")

            ' The import reads the installed copy in the repository, not the temp file deleted
            ' above.
            Call ImportFile(mstrUpdateRepository & _strImportFile)

            PostMessage("")
            PostMessage("Complete.")

            ' Lets the UI process pending messages before the import file is removed and the board
            ' is closed.
            Application.DoEvents()

            If DoesFileExist(mstrUpdateRepository & _strImportFile, False) Then
                Kill(mstrUpdateRepository & _strImportFile)
            End If

            ' Closes the message board for this node once the import is done.
            moMessageBoard.ShutMessageBoard(Me)
        Else

            PostMessage("")
            PostMessage("Authentication with update server failed.")
            ' The failure is both posted to the board and shown in a modal box.
            MsgBox("Authentication with update server failed.", MsgBoxStyle.Information)

        End If

    End Sub

    ''' <summary>
    ''' Looks up the import company for the current solution, then runs PLRepOut's import with the
    ''' shared connection and the parent's template path and pathing flag. The connection is
    ''' detached afterwards.
    ''' </summary>
    Public Function ImportFile(ByVal FileName As String) As Object

        Dim objPLRepOut As ObvoLor.PLRepOut
        Dim mstrCompany As String

        mstrCompany = GetCompanyNameForImport(glngSolutionIDFromUI, moUI)

        objPLRepOut = New ObvoLor.PLRepOut
        With objPLRepOut
            .Connection = GData.Connection
            .ImportReport(-1, mstrTemplatePath, "", "", FileName, "", False, "", 0, mstrCompany, ParentNode.AbsolutePathing)
            .Connection = Nothing
        End With

        objPLRepOut = Nothing


    End Function

#Region " Download & related functions "

    ''' <summary>
    ''' Needs moMessageBoard to be set; each message is also traced when tracing is on.
    ''' </summary>
    Private Sub PostMessage(ByVal message As String)
        moMessageBoard.PostMessage(message, Me)
        If (gblnTracingOn) Then TraceMessage("Community Message : " & message)
    End Sub

    ''' <summary>
    ''' Downloads one library file as bytes into a new temp file and returns that file's path.
    ''' Server errors, non-array data and zero-length files raise. The temp file is deleted before
    ''' raising in the server-error and empty cases.
    ''' </summary>
    Function GetBinaryFile(ByVal FileName As String, ByVal FileId As Integer, ByVal Company As String, Optional ByVal Password As Object = Nothing) As Object

        Dim _strSQL As String
        Dim _tempFile As String
        Dim _arrData As Byte()
        Dim _lngFileHandle As Object


        ' The password is scrambled here, so callers pass it in plain form.
        Password = modScrambler.Scramble(CStr(Password), SCRAMBLE_KEY, False)

        _tempFile = modWinTempFiles.CreateTempFile("ALXCAB")

        _strSQL = "Cmd=" & modScrambler.Scramble("DownloadALX", SCRAMBLE_KEY, False) & _
                   "&Lib=" & modScrambler.Scramble(FileId, SCRAMBLE_KEY, False) & _
                   "&OperatorCode=" & modScrambler.Scramble(Company, SCRAMBLE_KEY, False) & _
                   "&Password=" & Password & "&" & _
                   "RepCommID=" & modScrambler.Scramble(Me.Parent.ID, SCRAMBLE_KEY, False)


        If gblnTracingOn Then
            TraceMessage("Community GetBinaryFile : " & mstrWebServicePage & "?" & _strSQL)
        End If

        With ASPStub()
            _arrData = .Query(mstrWebServicePage, _strSQL, "", False, True, mblnDebugging, InetCtlsObjects.DataTypeConstants.icByteArray)
        End With

        ' If there is an error then raise it.
        If Microsoft.VisualBasic.Left(System.Text.Encoding.Unicode.GetString(_arrData), 7) = "[ERROR]" Then
            ' Error responses are detected by decoding the bytes as UTF-16 and checking the
            ' prefix; the temp file is deleted before the error is raised.
            Kill(_tempFile)
            GLOB.AXLentAdmin.Errors("HTTP_SERVER_ERROR").RaiseMe(New Object() {_arrData})
        ElseIf Microsoft.VisualBasic.Left(System.Text.Encoding.Unicode.GetString(_arrData), 6) = "[MSG]:" Then
            Kill(_tempFile)
            GLOB.AXLentAdmin.Errors("HTTP_SERVER_MSG").RaiseMe(New Object() {Replace(System.Text.Encoding.Unicode.GetString(_arrData), "[MSG]:", "")})

        End If

        ' If _arrData is an array then we can save it to the filesystem as a binary file
        If IsArray(_arrData) Then
            ' FreeFile supplies an unused file number for the binary write.
            _lngFileHandle = FreeFile()
            FileOpen(_lngFileHandle, _tempFile, OpenMode.Binary)
            FilePut(_lngFileHandle, _arrData)
            FileClose(_lngFileHandle)
        Else
            ' Binary Data is not an array.
            GLOB.AXLentAdmin.Errors("BIN_FILE_GET_ERR").RaiseMe(New Object() {FileName})
        End If

        ' If the file is < 1 Byte (i.e. no data) then dissallow the import.
        If FileLen(_tempFile) <= 0 Then
            Kill(_tempFile)
            GLOB.AXLentAdmin.Errors("EMPTY_FILE_DOWNLOADED").RaiseMe(New Object() {FileName})
        End If

        Return _tempFile

    End Function

    ''' <summary>
    ''' Returns True when the fixed page pipeline_qry.asp returns at least one row for the scrambled
    ''' company and password. No rows means failure.
    ''' </summary>
    Public Function Authenticate(ByVal Company As String, Optional ByVal Password As Object = Nothing) As Boolean

        Dim _strSQL As String
        Dim _rstData As ADODB.Recordset

        If mblnDebugging Then MsgBox("Company : " & Company & " Password: " & Password, MsgBoxStyle.Information, "Tracing")

        Password = modScrambler.Scramble(CStr(Password), SCRAMBLE_KEY, False)

        _strSQL = "Cmd=" & modScrambler.Scramble("Authenticate", SCRAMBLE_KEY, False) & _
                   "&OperatorCode=" & modScrambler.Scramble(Company, SCRAMBLE_KEY, False) & _
                   "&Password=" & (Password)

        If gblnTracingOn Then
            TraceMessage("Community Authenticate : pipeline_qry.asp?" & _strSQL)
        End If

        With ASPStub()
            _rstData = .Query("pipeline_qry.asp", _strSQL, "", True, False, mblnDebugging, InetCtlsObjects.DataTypeConstants.icString)
        End With

        Authenticate = Not (_rstData.EOF And _rstData.BOF)

        ' From here on errors are ignored, so closing the recordset cannot change the result
        ' already computed.
        On Error Resume Next

        If _rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
            _rstData.Close()
        End If

        _rstData = Nothing

    End Function


    ''' <summary>
    ''' Installs TempFile into the repository under FileName as a small transaction. Each completed
    ''' step is logged, and on error the logged steps are undone in reverse before the saved error
    ''' is raised again. Example: an old file exists and the final copy fails, leaving the steps
    ''' checked, backed up and killed. The rollback restores the old file from OLD_, then deletes
    ''' OLD_. On success the OLD_ backup stays in the repository.
    ''' </summary>
    Private Sub CarefulFileReplace(ByVal FileName As String, ByVal TempFile As String, Optional ByRef colDBUpdates As VB.Collection = Nothing)

        Dim _arrDeepThroat As Object
        Dim intLoop As Integer
        Dim blnError As Boolean = True


        On Error GoTo RaiseError
        ' BIG ERROR HANDLER UP AHEAD


        ' Backup old File if it exists.
        If DoesFileExist(mstrUpdateRepository & FileName, False) Then

            Call AddTXStep(_arrDeepThroat, TXSteps.eCheckedForOldDongle)
            PostMessage("Backing up old File")
            ' The backup is taken before the old file is deleted, so the rollback can restore it.
            FileCopy(mstrUpdateRepository & FileName, mstrUpdateRepository & "OLD_" & FileName)
            Call AddTXStep(_arrDeepThroat, TXSteps.eOldDongleBackedUp)

            PostMessage("Destroying old File")
            Kill(mstrUpdateRepository & FileName)
            Call AddTXStep(_arrDeepThroat, TXSteps.eKilledOldDOngle)
        Else
            Call AddTXStep(_arrDeepThroat, TXSteps.eCheckedForOldDongle)
        End If

        ' Create the new File.
        PostMessage("Creating New File")
        FileCopy(TempFile, mstrUpdateRepository & FileName)
        Call AddTXStep(_arrDeepThroat, TXSteps.eCreatedNewDongle)

        ' Something has been commmited to the DB and if it fails it must be backed out of.
        If Not colDBUpdates Is Nothing Then
            PostMessage("DB Commits")
            ' Download passes no collection, so this branch runs only for callers that supply DB
            ' updates.
            Call msub_IEditable_Update(colDBUpdates, Me, False, False, "", Nothing, True)
            AddTXStep(_arrDeepThroat, TXSteps.eUpdatedCoRecord)
        End If


        blnError = False

        Exit Sub

RaiseError:
        ' The error is saved first, so the file operations in the rollback cannot overwrite it
        ' before PopError raises it again.
        modCommonExtensions.PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))

        If blnError Then

            If IsArray(_arrDeepThroat) Then

                ' Slot 0 of the log is never filled by AddTXStep and matches no case.
                For intLoop = UBound(_arrDeepThroat) To LBound(_arrDeepThroat) Step -1

                    Select Case _arrDeepThroat(intLoop)

                        Case TXSteps.eCheckedForOldDongle
                            ' Nothing to do.

                        Case TXSteps.eOldDongleBackedUp
                            Kill(mstrUpdateRepository & "OLD_" & FileName)

                        Case TXSteps.eKilledOldDOngle
                            FileCopy(mstrUpdateRepository & "OLD_" & FileName, mstrUpdateRepository & FileName)

                        Case TXSteps.eCreatedNewDongle
                            Kill(mstrUpdateRepository & FileName)

                        ' This step has no undo action, so committed updates remain after a
                        ' rollback.
                        Case TXSteps.eUpdatedCoRecord

                    End Select


                Next

            End If


        Else
            ' Cool nothing to do.

        End If

        ' Raises the saved error again and clears it, so the caller sees the original failure.
        modCommonExtensions.PopError(CError.RaiseActions.eRaiseAndClear)

    End Sub

    ''' <summary>
    ''' Steps numbered from 1 in the order CarefulFileReplace performs them.
    ''' </summary>
    Private Enum TXSteps
        eCheckedForOldDongle = 1
        eOldDongleBackedUp
        eKilledOldDOngle
        eCreatedNewDongle
        eUpdatedCoRecord
    End Enum

    ''' <summary>
    ''' Appends a step to a variant array, creating it on first use. Example: the first call gives
    ''' bounds 0 To 1 with the step at 1; the second gives 0 To 2 with the new step at 2.
    ''' </summary>
    Private Sub AddTXStep(ByRef Steps As Object, ByVal StepType As TXSteps)

        If IsArray(Steps) Then
            ReDim Preserve Steps(0 To UBound(Steps) + 1)
        Else
            ReDim Steps(0 To 1)
        End If

        Steps(UBound(Steps)) = StepType

    End Sub

#Region " Common Error Handling "
    ''' <summary>
    ''' Does nothing without a UI object, and any error from the UI call is ignored.
    ''' </summary>
    Private Sub TraceMessage(ByVal msg As String)
        On Error Resume Next
        If Not moUI Is Nothing Then moUI.TraceMsgWrite(msg)
    End Sub
#End Region


#End Region

#End Region

End Class
End Namespace
