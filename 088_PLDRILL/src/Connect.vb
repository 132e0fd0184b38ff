' Connects a COM add-in to its host application through IDTExtensibility2 and adds a popup menu
' with six buttons to the host's first command bar. OnConnection stores the host object. If the
' add-in was not loaded at host startup, it runs OnStartupComplete itself. OnStartupComplete sets
' up the resource captions, then either builds the menu or re-attaches to an existing one, and
' stores the buttons in oEvents. On removal, OnDisconnection routes to OnBeginShutdown, which
' deletes the menu and clears oEvents, so oHostApp, cbcCustom and oEvents are the state these
' handlers share.
Imports Microsoft.Office.Core
Imports Extensibility
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic

''' <summary>
''' The ProgId is the COM name under which the host finds and creates this class.
''' </summary>
<ProgId("Connect_NET.Connect")> _
Public Class Connect
    Implements IDTExtensibility2

    ''' <summary>
    ''' Used as the menu caption only when LanguageResourcesExistForExcelVersion returns False.
    ''' </summary>
    Private Const ADDIN_MENU_CAPTION As String = "Report Tools"
    ''' <summary>
    ''' Set in OnStartupComplete and deleted in OnBeginShutdown; if startup never ran it stays
    ''' Nothing, and Resume Next skips the failing deletes.
    ''' </summary>
    Private cbcCustom As CommandBarPopup
    'the application object, referrer for all applicaton based operations
    Private oHostApp As Object

    Public ReadOnly Property DLLVersion() As String
        Get
            DLLVersion = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
        End Get
    End Property
    Public ReadOnly Property InstallPath() As String
        Get
            InstallPath = My.Application.Info.DirectoryPath
        End Get
    End Property

    Private Sub IDTExtensibility2_OnConnection(ByVal Application As Object, ByVal ConnectMode As Extensibility.ext_ConnectMode, ByVal AddInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
        ' Any failing step here is silently skipped.
        On Error Resume Next
        oHostApp = Application
        ' A host raises OnStartupComplete only for add-ins loaded at startup, so a later load must
        ' run it directly.
        If ConnectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
            'no further startup notifications expected, so manually run the startupComplete code
            'if host app is excel, this is the way all manual installs are done
            IDTExtensibility2_OnStartupComplete(custom)
        End If
    End Sub


    Private Sub IDTExtensibility2_OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
        On Error GoTo errhandler
        'in this example, the application is expected to startup 
        'AFTER connect (not always the case)
        Dim oControls As CommandBarControls
        Dim AppLanguageCode As String
        Dim strMenuCaption As String
        ' The flag is set before any UI work, so the menu is built at most once even if
        ' OnStartupComplete is reached from both OnConnection and the host.
        If Initialised = False Then
            Initialised = True

            GRES = New CResxPLDRILL
            ' The language must be chosen and the resource collection set before any GRES caption
            ' is read below.
            AppLanguageCode = GetLanguageCodeFromExcelLangId(GetExcelLanguagePackID(oHostApp))
            TrySetResourceCollection(AppLanguageCode)
            If LanguageResourcesExistForExcelVersion(oHostApp) Then
                strMenuCaption = GRES.LBLREPORTTOOLS
            Else
                'Use a default (English) menu name
                strMenuCaption = ADDIN_MENU_CAPTION
            End If

            ' Re-uses a menu with the same caption instead of adding a duplicate popup.
            If Not IsObjectInControlsCollection(oHostApp.CommandBars(1), strMenuCaption) Then
                cbcCustom = CType(oHostApp.CommandBars(1).Controls.Add(MsoControlType.msoControlPopup), CommandBarPopup)
                cbcCustom.Caption = strMenuCaption
                oControls = cbcCustom.Controls

                'buttons that will populate the menu.
                oEvents.oBtnDrill = CType(oControls.Add(MsoControlType.msoControlButton), CommandBarButton)
                With oEvents.oBtnDrill
                    .Caption = GRES.BTNDRILLDOWN
                    .Tag = .Caption
                End With

                oEvents.oBtnHideZeros = CType(oControls.Add(MsoControlType.msoControlButton), CommandBarButton)
                With oEvents.oBtnHideZeros
                    .Caption = GRES.BTNHIDEZEROROWS
                    .Tag = .Caption
                End With

                oEvents.oBtnQuickPivot = CType(oControls.Add(MsoControlType.msoControlButton), CommandBarButton)
                With oEvents.oBtnQuickPivot
                    .Caption = GRES.BTNQUICKPIVOT
                    .Tag = .Caption
                End With

                oEvents.oBtnFormatPivot = CType(oControls.Add(MsoControlType.msoControlButton), CommandBarButton)
                With oEvents.oBtnFormatPivot
                    .Caption = GRES.BTNFORMATPIVOT
                    .Tag = .Caption
                End With

                oEvents.oBtnAddAccounts = CType(oControls.Add(MsoControlType.msoControlButton), CommandBarButton)
                With oEvents.oBtnAddAccounts
                    .Caption = GRES.BTNADDACCOUNTS
                    .Tag = .Caption
                End With

                oEvents.oBtnAbout = CType(oControls.Add(MsoControlType.msoControlButton), CommandBarButton)
                With oEvents.oBtnAbout
                    .Caption = GRES.BTNABOUTREPORTTOOLS
                    .Tag = .Caption
                End With
            Else
                ' Buttons are found by caption, so the captions GRES returns now must match those
                ' the menu was built with; any lookup that fails jumps to errhandler, leaving the
                ' remaining buttons unassigned.
                cbcCustom = CType(oHostApp.CommandBars(1).Controls(strMenuCaption), CommandBarPopup)
                oControls = cbcCustom.Controls
                oEvents.oBtnDrill = CType(oControls(GRES.BTNDRILLDOWN), CommandBarButton)
                oEvents.oBtnHideZeros = CType(oControls(GRES.BTNHIDEZEROROWS), CommandBarButton)
                oEvents.oBtnQuickPivot = CType(oControls(GRES.BTNQUICKPIVOT), CommandBarButton)
                oEvents.oBtnFormatPivot = CType(oControls(GRES.BTNFORMATPIVOT), CommandBarButton)
                oEvents.oBtnAddAccounts = CType(oControls(GRES.BTNADDACCOUNTS), CommandBarButton)
                oEvents.oBtnAbout = CType(oControls(GRES.BTNABOUTREPORTTOOLS), CommandBarButton)
            End If
        End If
        ' Keeps the normal path from falling into the message box.
        Exit Sub
errhandler:
        ' Initialised is already True here, so a failed setup is not retried on later calls.
        MsgBox("Error : " & Err.Description, MsgBoxStyle.Exclamation, "Report Tools Add-in")
    End Sub

    Private Sub IDTExtensibility2_OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
        'use this event to close down your application in a controlled manner
        'any UI being used by the Add-In should be removed in a graceful way
        On Error Resume Next
        ' At host shutdown the host raises OnBeginShutdown itself; any other removal must run the
        ' cleanup here.
        If RemoveMode <> Extensibility.ext_DisconnectMode.ext_dm_HostShutdown Then
            'shutdown is not automatic, so call it manually
            IDTExtensibility2_OnBeginShutdown(custom)
        End If
        oHostApp = Nothing
    End Sub

    Private Sub IDTExtensibility2_OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
        On Error Resume Next
        'tidy ui and other property changes made at startup   
        Dim ctl As CommandBarControl
        ' The child buttons are deleted before the popup that holds them.
        For Each ctl In cbcCustom.Controls
            ctl.Delete()
        Next
        cbcCustom.Delete()
        ' Drops the button references stored during startup.
        oEvents = Nothing
    End Sub

    ''' <summary>
    ''' No response is needed when the host's add-in list changes; the empty body only satisfies the
    ''' interface.
    ''' </summary>
    Private Sub IDTExtensibility2_OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

    End Sub
End Class
