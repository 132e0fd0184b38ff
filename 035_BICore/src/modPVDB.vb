' Finds, creates and drops named database entries on a database server, where each entry links a
' data dictionary (DDF) folder to a folder of DAT files. Most routines late-bind a server object
' through TryGetObject and then call Connect, do one action, and call DisConnect. Lookups match on
' the DAT path after converting it with PathToUNC. Creation may first copy the four dictionary
' files and ask the user when their timestamps differ. The session values PervasiveServer,
' ManualPervasiveConfig and PastelDatabase steer or receive results.
Option Strict Off
Option Explicit On

Imports PLLIB
Imports PLPLUGD
Imports ADODB
Imports Microsoft.VisualBasic.Compatibility

Module modPVDB


    Public Const CONNECTION_PROBLEM = &HBB9F6642

    ''' <summary>
    ''' Returns whatever GetPVDBList yields for Server; the default empty Server is passed through
    ''' unchanged.
    ''' </summary>
    Public Function UserSelectPVDB(Optional ByVal Server As String = "") As String

        Dim oPVDB As PLPLUGD.CPVDB
        Dim sName As String

        oPVDB = New PLPLUGD.CPVDB
        If Not oPVDB Is Nothing Then

            Dim retVal = oPVDB.GetPVDBList(Server)
            sName = retVal
        Else
            GLOB.AXLentAdmin.Errors("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe("PLPLUGD.DLL (Pevasive.SQL DB Manager)")
        End If

        UserSelectPVDB = sName

    End Function

    ''' <summary>
    ''' Scans every database on the session's PervasiveServer and compares, without regard to case,
    ''' each DAT path with the UNC form of DatFilePath. The loop does not stop on a match, so the
    ''' last matching row sets both PastelDatabase and the result. With no match the session is
    ''' untouched and the function returns its default value.
    ''' </summary>
    Public Function GetPVDBNameForDATPAth(ByVal DatFilePath As String) As String

        Dim oPVDB As IBrowsable, oPVSSRV As CPVSServer

        oPVDB = New CPVSServer
        ' The same object seen as CPVSServer, so ServerName can be set before the IBrowsable
        ' refreshes run.
        oPVSSRV = oPVDB
        With oPVSSRV
            .ServerName = GSesh("PervasiveServer")
        End With
        ' The server and then its child list are refreshed before reading, so the scan sees the
        ' current databases.
        oPVDB.Refresh()
        oPVDB.Children.Refresh()

        With oPVDB.Children
            Do While Not .EOF
                If UCase(.RawData.Fields("DAT").Value) = UCase(PathToUNC(DatFilePath)) Then
                    GSesh("PastelDatabase") = .RawData.Fields("name").Value
                    GetPVDBNameForDATPAth = .RawData.Fields("name").Value
                End If
                .MoveNext()
            Loop
        End With

        oPVDB = Nothing
        oPVSSRV = Nothing

    End Function

    ''' <summary>
    ''' Steps run in order: the trial notice, the DDF path check, the DAT check and dictionary copy
    ''' (skipped under manual config), an optional login, and then connect, create, disconnect. The
    ''' return value is never assigned.
    ''' </summary>
    Public Function CreatePVDBNameForDATPAth(ByVal Name As String, _
                                        ByVal Server As String, _
                                        ByVal DDFFilePath As String, _
                                        ByVal DatFilePath As String, _
                                        ByVal User As String, _
                                        ByVal Password As String, _
                                        ByVal ForceLogin As Boolean) As String
        '-------------------------------------------------------------------
        'Creates a Database from an existing Attrib, File and Field.ddf and Index.ddf
        'and the DAT files contained in the DatFilePath folder
        '-------------------------------------------------------------------
        Dim oPVSSRV As Object, udtCreds As modLogin.udtLoginCreds

        If gblnTrialPeriodActive Then
            If GSesh("TrialWarned") = 0 Then
                MsgBox(GLOB.AXLentAdmin.GetLabel("SYS_NOT_REGISTERED", gstrSystemName), vbInformation, "", "", 0)
                GAPP.SaveSetting("TrialWarned", 1, "Publisher")
            End If
        End If

        ' Rejects an empty dictionary path before any file work.
        If DDFFilePath <= "" Then
            GLOB.AXLentAdmin.Errors("NO_DDF_FILE_PATH_SUPPLIED").RaiseMe()
        End If

        If Not GSesh("ManualPervasiveConfig") Then
            ' Uses a wildcard pattern, so any one .DAT file in the folder satisfies the check.
            If Not DoesFileExist(WrapPath(DatFilePath) & "*.DAT", False) Then
                GLOB.AXLentAdmin.Errors("NO_DAT_FILES_IN_FOLDER").RaiseMe(DatFilePath)
            End If
            ' The dictionary files come from the application's own folder and go into DDFFilePath,
            ' not into the DAT folder.
            PutDDFFilesInDATPath(WrapPath(My.Application.Info.DirectoryPath), WrapPath(DDFFilePath))
        End If

        If Not GSesh("ManualPervasiveConfig") Then
        End If

        ' When forced, the login prompt's credentials replace the User and Password arguments;
        ' cancelling raises USER_CANCELLED.
        If ForceLogin = True Then
            udtCreds = Login(frmLogin.eLoginModes.eUserPswd, "Admin Login to " & Server, "Administrator", "")
            If udtCreds.Cancelled Then GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
            User = udtCreds.User
            Password = udtCreds.Pswd
        End If

        oPVSSRV = TryGetObject("PLPVSSRV.CPVSServer", True, "CANT_GET_OBJECT")

        With oPVSSRV
            .Server = Server
            .User = User
            .Password = Password
            .Connect()
            ' Both paths go over as UNC so the server can resolve them.
            .CreateDBName(Name, PathToUNC(DDFFilePath), PathToUNC(DatFilePath))
            .DisConnect()
        End With

        oPVSSRV = Nothing

    End Function

    ''' <summary>
    ''' Any difference in timestamps, older or newer, triggers the prompt. Example: a missing target
    ''' Index.ddf is copied silently; a present one with another date is overwritten only on Yes.
    ''' Any failure, a copy error included, becomes COPY_DDF_ERROR naming all four files.
    ''' </summary>
    Private Sub PutDDFFilesInDATPath(ByVal SourcePath As String, ByVal TargetPath As String)
        'Looks for File.ddf, Field.ddf, Index.ddf and ATTRIB.ddf
        'In TargetPath. If not found will copy it from SourcePath.
        'If a file is found in both paths with different dates,
        'asks whether it should be overwritten
        '-----------------------------------------------------------
        On Error GoTo PROC_ERR

        Dim arrFiles() As String, intIndex As Integer
        Dim dtSource As Date, dtTarget As Date

        ' Splitting on ", " gives four names at indexes 0 to 3.
        arrFiles = Split("File.ddf, Field.ddf, Index.ddf, ATTRIB.ddf", ", ")

        For intIndex = LBound(arrFiles) To UBound(arrFiles)
            If Not DoesFileExist(TargetPath & arrFiles(intIndex), False) Then
                If DoesFileExist(SourcePath & arrFiles(intIndex), True) Then
                    FileCopy(SourcePath & arrFiles(intIndex), TargetPath & arrFiles(intIndex))
                End If
            Else
                If DoesFileExist(SourcePath & arrFiles(intIndex), True) Then
                    dtSource = FileDateTime(SourcePath & arrFiles(intIndex))
                    dtTarget = FileDateTime(TargetPath & arrFiles(intIndex))
                    If dtSource <> dtTarget Then
                        If MsgBox(GLOB.AXLentAdmin.GetLabel("DDF_EXISTENCE_PROMPT", arrFiles(intIndex), SourcePath & arrFiles(intIndex), VB6.Format(dtSource, _
                            "DD-MMM-YYYY hh:mm:ss"), TargetPath & arrFiles(intIndex), VB6.Format(dtTarget, "DD-MMM-YYYY hh:mm:ss"), TargetPath, SourcePath), _
                            vbQuestion + vbYesNo, GLOB.AXLentAdmin.GetLabel("DDF_CONFLICT", Nothing), "", 0) = vbYes Then
                            FileCopy(SourcePath & arrFiles(intIndex), TargetPath & arrFiles(intIndex))
                        End If
                    End If
                End If
            End If
        Next intIndex

        Exit Sub
PROC_ERR:
        GLOB.AXLentAdmin.Errors("COPY_DDF_ERROR").RaiseMe("File.ddf, Field.ddf, Index.ddf, ATTRIB.ddf", SourcePath, TargetPath, Err.Description)
    End Sub

    ''' <summary>
    ''' Probes the client by connecting. Success disconnects and returns True. Error 53 (file not
    ''' found) either raises PVS_NOT_INSTALLED_OR_BROKEN or returns False, and any other error is
    ''' re-raised. Object creation happens before On Error Resume Next, so a failure there is not
    ''' trapped here.
    ''' </summary>
    Public Function IsPVSClientInstalled(ByVal RaiseError As Boolean) As Boolean

        Dim oPVS As Object

        IsPVSClientInstalled = False

        oPVS = TryGetObject("PLPVSSRV.CPVSServer", True, "CANT_GET_OBJECT")

        On Error Resume Next

        oPVS.Connect()

        If Err.Number Then
            Dim lngErrNumber As Integer, strErrSource As String, strErrDescription As String
            With Err
                strErrDescription = Err.Description
                lngErrNumber = Err.Number
                strErrSource = .Source
                ' The error details are saved before On Error GoTo 0 clears Err, so PopError can
                ' raise them again afterwards.
                PushError(lngErrNumber, strErrSource, strErrDescription, "", "")
                Select Case lngErrNumber
                Case 53
                    On Error GoTo 0
                    If RaiseError Then
                        GLOB.AXLentAdmin.Errors("PVS_NOT_INSTALLED_OR_BROKEN").RaiseMe(strErrDescription)
                    Else
                        IsPVSClientInstalled = False
                    End If
                Case Else
                    On Error GoTo 0
                    PopError(CError.RaiseActions.eRaiseAndClear)
                End Select
                On Error GoTo 0
            End With
        Else
            oPVS.DisConnect()
            On Error GoTo 0
            IsPVSClientInstalled = True
        End If

    End Function

    ''' <summary>
    ''' Returns the name of the first database whose DAT path matches, or "" if none does. Both
    ''' sides pass through PathToUNC and WrapPath, so both are normalised the same way. The server
    ''' is disconnected before the returned recordset is read.
    ''' </summary>
    Public Function FindPVDBNameForDATPAth(ByVal Server As String, ByVal DDFFilePath As String, ByVal DatFilePath As String, ByVal User As String, ByVal Password As String, ByRef rstAll As ADODB.Recordset) As String

        Dim oPVS As Object, rstPVDB As ADODB.Recordset, blnFound As Boolean

        FindPVDBNameForDATPAth = ""

        oPVS = TryGetObject("PLPVSSRV.CPVSServer", True, "CANT_GET_OBJECT")

        With oPVS

            .Server = Server
            .User = User
            .Password = Password
            .Connect()
            rstPVDB = .GetDBNames(False)
            .DisConnect()
        End With

        With rstPVDB
            ' blnFound ends the scan at the first match, unlike GetPVDBNameForDATPAth.
            Do While Not .EOF And Not blnFound
                If WrapPath(PathToUNC(CStr(.Fields("DAT").Value))) = WrapPath(PathToUNC(DatFilePath)) Then
                    blnFound = True
                    FindPVDBNameForDATPAth = .Fields("name").Value
                End If
                .MoveNext()
            Loop
        End With

        oPVS = Nothing

    End Function

    ''' <summary>
    ''' Sets no Server, User or Password, so it relies on whatever state TryGetObject's object
    ''' holds. The paths are passed as given, without UNC conversion.
    ''' </summary>
    Public Sub TryCreateSAASPVDB(ByVal PVDBName As String, ByVal DDFPath As String, ByVal DATPath As String)
        Dim oPVSSRV As Object

        oPVSSRV = TryGetObject("PLPVSSRV.CPVSServer", True, "CANT_GET_OBJECT")

        With oPVSSRV
            .Connect()
            .CreateDBName(PVDBName, DDFPath, DATPath)
            .DisConnect()
        End With

        oPVSSRV = Nothing
    End Sub

    Public Sub TryDropSAASPVDB(ByVal PVDBName As String)
        Dim oPVSSRV As Object
        oPVSSRV = TryGetObject("PLPVSSRV.CPVSServer", True, "CANT_GET_OBJECT")

        With oPVSSRV
            .Connect()
            ' Only DropDBName errors are ignored, such as a name that does not exist; Connect and
            ' DisConnect errors still propagate.
            On Error Resume Next
            .DropDBName(PVDBName)
            On Error GoTo 0
            .DisConnect()
        End With

        oPVSSRV = Nothing
    End Sub

End Module
