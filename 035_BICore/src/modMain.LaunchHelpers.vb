Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.Reflection
Imports stdole
Imports System.Drawing
Imports System.ComponentModel
Imports PLLIB
Imports BICore.modIxsaNixAdmin

Partial Module modMain

    ''' <summary>
    ''' A switch counts only as a whole word: surrounded by spaces, or at the very start or end of
    ''' the line.
    ''' </summary>
    Public Sub SetTraceMode(CommandLine As String)
        'TRACES...
        'MUCHAS (-Z ON *ADDITION* TO -D)
        If InStr(CommandLine, " -D ") Or Left(CommandLine, 3) = "-D " Or Right(CommandLine, 3) = " -D" Or CommandLine = "-D" Then
            Tracing = True
        Else
            Tracing = False
        End If

        ' This is checked after -D, so -Z turns tracing on even without -D.
        If InStr(CommandLine, " -Z ") Or Left(CommandLine, 3) = "-Z " Or Right(CommandLine, 3) = " -Z" Or CommandLine = "-Z" Then
            GSesh("SQLDebugReadOnly") = True
            Tracing = True
        Else
            GSesh("SQLDebugReadOnly") = False
        End If

        'RENDER SCREENS NOMATTER WHAT...
        If InStr(CommandLine, " -X ") Or Left(CommandLine, 3) = "-X " Or Right(CommandLine, 3) = " -X" Or CommandLine = "-X" Then
            GSesh("RenderScreen") = True
        Else
            GSesh("RenderScreen") = False
        End If
    End Sub
    Public Sub SplashScreen(Optional Seconds As Double = 1.5)

        'If we are using Accpacc elsewhere in the enterprise don't use BICore skin and don't show intro screen...
        If IsBICore() Then
        Else
            Load(frmSplash)
            frmSplash.Visible = False
            ' DisplayFor is in milliseconds and Abs keeps it positive, so the default 1.5 and -1.5
            ' both give 1500.
            frmSplash.DisplayFor = Math.Abs(Seconds) * 1000
            frmSplash.ShowDialog()
        End If

    End Sub
    Public Function DongleStub() As Object
        Dim MyDongle
        Dim UsesEvdaviaLicensing As Boolean = False

        If IsBICore Then
            If Not GIntegrator Is Nothing Then
                If GIntegrator.Licensing.UsesEvdaviaLicensing Then UsesEvdaviaLicensing = True
            End If
        Else
            If IsEvdaviaDCS() Then UsesEvdaviaLicensing = True
        End If

        If UsesEvdaviaLicensing Then
            MyDongle = New CVirtualDongle
        Else
            On Error Resume Next
            MyDongle = UpgradeSupport.PLDONGLECDongle_definst
            ' On Error GoTo 0 clears Err, so the other-error branch pushes Err's details before
            ' resetting, and both branches reset so the raise reaches the caller instead of being
            ' swallowed by Resume Next.
            Select Case Err.Number
            Case 0
            ' Error 429 means the dongle object could not be created, which is reported as
            ' NO_DONGLE_INSTALLED rather than passed on as a raw error.
            Case 429 'dongle as a souce object does not exist
                On Error GoTo 0
                GLOB.AXLentAdmin.Errors("NO_DONGLE_INSTALLED").RaiseMe
            Case Else
                Call PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
                On Error GoTo 0
                PopError(CError.RaiseActions.eRaiseAndClear)
            End Select
        End If
        DongleStub = MyDongle
    End Function
    Public Function AttemptDLLRegistration(ErrorMsg As String, DLLName As String) As Boolean
        On Error GoTo BadDLL
        ' This changes only the local copy of the name, which now carries the library path prefix.
        DLLName = WrapPath(GetClientSetting("LibPath")) & DLLName
        Dim vbYesOrNo As Integer
        If gblnUnattendedExec = False Then
            vbYesOrNo = MsgBox(ErrorMsg, MsgBoxStyle.YesNo + MsgBoxStyle.Critical, GLOB.AXLentAdmin.GetLabel("COMPONENT_REG_PROBLEM"))
        Else
            vbYesOrNo = 0
        End If

        ' Unattended runs leave the answer at 0, never vbYes, so they and a user who declines both
        ' return True without registering; False comes only from a non-zero exit code or an error.
        If vbYesOrNo = vbYes Then
            If ShellExecuteLaunchAndWait(WrapPath(My.Application.Info.DirectoryPath) & "PLMAINT.EXE", "SILENTREGDLLS " & DLLName, My.Application.Info.DirectoryPath) = 0 Then
                AttemptDLLRegistration = True
            Else
                AttemptDLLRegistration = False
            End If
        Else
            AttemptDLLRegistration = True
        End If

        Exit Function
BadDLL:
        MsgBox(Err.Description, MsgBoxStyle.Critical, GLOB.AXLentAdmin.GetLabel("CONFIGURATION_PROBLEM"))
        AttemptDLLRegistration = False
    End Function


    Public Sub UpdateMetabase(FileName As String, Optional Interactive As Boolean = True, Optional Progress As Boolean = False,
                              Optional ByRef SVDConnection As CData = Nothing)
        Dim PLMetaImport As New CXLentRoot
        PLMetaImport.UpdateMetabase(FileName, False, Interactive, Progress, SVDConnection)
        PLMetaImport = Nothing
    End Sub
    Public Function UpdateMetabaseNonInteractive(FileName As String) As Boolean
        Dim PLMetaImport As New CXLentRoot
        On Error Resume Next
        PLMetaImport.UpdateMetabase(FileName, False, False, False)
        ' Any error from the import is swallowed and reported only as False.
        If Err.Number = 0 Then
            UpdateMetabaseNonInteractive = True
        Else
            UpdateMetabaseNonInteractive = False
        End If
        PLMetaImport = Nothing
    End Function

    Private Function GetLaunchMessage(CommandLine As String) As String
        Return Nothing
    End Function
    Private Function GetCommandParameterString(CommandLine As String, ParamIdentifier As String) As String
        Dim Results As Object = ParseCommandLine(CommandLine)
        If IsArray(Results) Then
            ' When a switch occurs more than once, the last occurrence wins. A missing switch
            ' returns Nothing.
            For idx As Integer = LBound(Results, 2) To UBound(Results, 2)
                If Results(1, idx) = ParamIdentifier Then
                    GetCommandParameterString = Results(2, idx)
                End If
            Next idx
        End If
    End Function

    ''' <summary>
    ''' For "-Efile -Tx" this gives (1,1)="E", (2,1)="file", (1,2)="T", (2,2)="x". Entries start at
    ''' column 1, so column 0 stays empty. With no delimiter the result is not an array.
    ''' </summary>
    Public Function ParseCommandLine(Data As String, Optional SwitchDelimeter As String = "-") As Object
  'Parses a command line out
  'Each switch is an occurence of a switch indentifier, immeadiatly followed by a parameter string
  'Returns an array
  'First dim is the switch (start location in string Data)
  'Second dim is each occurance of a switch

  'Returns array of this form
  '   Switch   Paremeter    etc...
  ' 0  [E]      SomeFile    [T] ...
  ' 1  [X]         C:\      [C] ...


  Dim iContinue As Integer   'For scanning the string
  ' A value ends at the next delimiter, so a value containing "-" is split into a new switch.
  Dim EndLoc As Integer      'End of current Switch/Parm set
  Dim iTemp As Integer       'Index holder for scan loops
  Dim s As String            'Temp string
  Dim Parts As Object         'The result, built up switch by switch
  
'Find First switch
    iContinue = InStr(Data, SwitchDelimeter)
    
    Do While iContinue > 0
    
        'Finally Found another switch
        'Get String between this SwitchDelimeter & the last one found if any
        'If the switch is not wrapped in quotes then the terminating char is another SwitchDelimeter
        EndLoc = InStr(iContinue + 1, Data, SwitchDelimeter)
        If EndLoc < 1 Then
            EndLoc = Len(Data)
        Else
            EndLoc = EndLoc - 1
        End If
        'If array does not Exist
        If IsArray(Parts) Then
            'Expand Array by One (Preserve)
            ReDim Preserve Parts(2, UBound(Parts, 2) + 1)
        Else
            'Create Array
            ReDim Parts(2, 1)
        End If
        'Here we have an array indexed by 0 and 1 ready to go
        Parts(1, UBound(Parts, 2)) = Mid(Data, iContinue + 1, 1)

        'Set the switch type, the 3rd dim is ALWAYS Paramters in Parenths, Quoted String or FileName
        '[P]   A quoted string or filename
        '[Q]   The same but is "QU" (quoted parameter) overriden regardless of spaces etc.
        '[R]   The same but is "RA" (Raw parameter) Quotes are stripped out if reccurrect (Must be started with a quote wrap to also be part of chars)

        Select Case UCase(Parts(1, UBound(Parts, 2)))
        Case "P"  'A Quoted string with no spaces will not be picked up if the
              'EndLoc is made the final index of the string
            Do While InStr(EndLoc, Data, "[_]") <> 0
                EndLoc = EndLoc + 1
            Loop
            Do While Not Mid(Data, EndLoc, 1) = SwitchDelimeter And EndLoc < Len(Data)
                EndLoc = EndLoc + 1
            Loop
            If Not EndLoc = Len(Data) Then
              EndLoc = EndLoc - 1
            End If

        End Select

    'Load the value [ust be called Paramter in 2, last dim
    'First Shift Left all non spaces
    Parts(2, UBound(Parts, 2)) = Trim(Mid(Data, iContinue + 2, EndLoc - iContinue - 1))

    'Now find next switch
    iContinue = InStr(EndLoc, Data, SwitchDelimeter)

    ' Only an uppercase R gets this stripping. For example, "-RQUabc" gives "abc" and "-RQabc"
    ' also gives "abc".
    If Parts(1, UBound(Parts, 2)) = "R" Then
        'Look for a quoted string
        If Left(Parts(2, UBound(Parts, 2)), 2) = "QU" Then
            'Raw, quoted, strip the inner most layer as the command line maker started with a quote wrap
            Parts(2, UBound(Parts, 2)) = Mid(Parts(2, UBound(Parts, 2)), 3)
        ElseIf Left(Parts(2, UBound(Parts, 2)), 1) = "Q" Then
            'Raw, non Quoted (should be cast by EWB0030) strip the inner most layer as the command line maker started with a quote wrap
            Parts(2, UBound(Parts, 2)) = Mid(Parts(2, UBound(Parts, 2)), 2)
        End If
    End If

    Loop

    ParseCommandLine = Parts
End Function


    Public Sub SetAppIcon(ByRef oBrowse As IBrowsable)
        ' Any failure leaves the current icon in place.
        On Error Resume Next
        Dim vIcon As String
        Dim bIconIsReference As Boolean

        'EMIII-1260 Retain Evdavia branding
        If GSesh("BrandingEnabled") And Not IsAllarixBI() And Not IsBICore() Then
            If BrandingBlobToFormIcon("icon_app", mdiMain) Then
                bIconIsReference = True
            End If
        End If
        ' The chosen browsable's icon is used when no branding icon was applied, and always in the
        ' Allarix variant.
        If Not (bIconIsReference) Or IsAllarixBI() Then
            If TypeOf oBrowse Is ISnapChooseIcon Then
                Dim oTest As ISnapChooseIcon
                oTest = XCast.CastISnapChooseIcon(oBrowse)
                vIcon = oTest.IconIdentifier
                If vIcon > "" Then
                    Call SetIcon(mdiMain.Handle.ToInt32, vIcon, True)
                End If
            End If
        End If
    End Sub
    Public Sub SetAppIconBICore(ByRef frmX As Form)
        Dim objPic As Image
        objPic = GIntegrator.GetModuleIcon(eLaunchMode)
        ' If no image exists for this launch mode, the form keeps its current icon.
        If Not objPic Is Nothing Then
            frmX.Icon = UpgradeHelpers.System_Drawing_Image.ToIcon(objPic)
        End If
        objPic = Nothing
    End Sub
    Public Sub SetFormIcon(ByRef frmX As Form, IPictureDisp As Image)
        If Not IPictureDisp Is Nothing Then
            If gblnTracing Then TraceLogMsg("IPictureDispToFormIcon objPic , frmX", "CALL ROUTINE")
            IPictureDispToFormIcon(IPictureDisp, frmX)
        End If
    End Sub

    Public Sub ElgnodChk()
        Dim MyDongle As CDonglePort
        Dim PortNum As Integer
        Dim UsesEvdaviaLicensing As Boolean = False

        ' In BICore mode GIntegrator must already be set, since it is read here without a Nothing
        ' check. Non-Evdavia licensing skips the dongle; Evdavia licensing skips it only for the
        ' TRIAL company, which also marks a trial version.
        If IsBICore Then
            If GIntegrator.Licensing.UsesEvdaviaLicensing Then
                UsesEvdaviaLicensing = (GSesh("CompanyName") = "TRIAL")
                gblnTrialVer = UsesEvdaviaLicensing
            Else
                UsesEvdaviaLicensing = True
            End If
        End If

        If Not UsesEvdaviaLicensing Then
            MyDongle = New CDonglePort
            MyDongle.VerifyCompanyExists()
            ' Each DongleStub call does its own lookup, so Verify and VerifyCompany may receive
            ' separate dongle objects.
            DongleStub.Verify(MyDongle)
            DongleStub.VerifyCompany(MyDongle)
            MyDongle = Nothing
        End If
 
    End Sub
    Private Function UseUpApplicationSingleUseObject() As Object
        Dim AppObj As Object
        Dim BailOut As Boolean = False

        On Error Resume Next
        AppObj = CreateObject("BICore.Application")

        If Err.Number = 429 And Not BailOut Then
            On Error GoTo 0
        End If
        UseUpApplicationSingleUseObject = AppObj
        AppObj = Nothing
    End Function
    Public Function GetBuildSpecificApplicationObject() As Object
        Dim AppObj As Object
        AppObj = TryGetObject("BICore.Application", True, "CANT_GET_OBJECT")
        GetBuildSpecificApplicationObject = AppObj
        AppObj = Nothing
    End Function
    Private Sub SetOlePendingBehaviour()

    End Sub

End Module
