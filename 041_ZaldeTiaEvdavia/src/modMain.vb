' Command-line setup utility that installs or removes Excel propagation entries and a COM bridge
' wrapper surrogate, restores COM DLL registrations, or rewrites the .NET Framework TrustManager
' prompting levels. Main sets defaults and hands the arguments to ProcessArgs, which turns
' switches into module-level flags. Main then runs each requested operation in a fixed order
' through the ExcelPropagation, COMSurrogate and COMDLLRegistration modules. The flags are shared
' module state, so parsing must finish before any operation reads them. Progress messages and the
' closing key wait appear only when -V clears silent mode, while errors always go to standard
' error.
Option Explicit On
Option Strict On


Imports Microsoft.Win32

Module modMain

    Private Const EXCEL_INSTALL_MESSAGE As String = "Install Excel Propagation Entries Complete"

    Private Const EXCEL_REMOVE_MESSAGE As String = "Remove Excel Propagation Entries Complete"

    Private Const EXCEL_OPERATION_ERROR As String = "Cannot install and remove Excel propagation entries in the same operation"

    Private Const SURROGATE_INSTALL_MESSAGE As String = "Register SICOMBridgeWrapper Surrogate Complete"

    Private Const SURROGATE_REMOVE_MESSAGE As String = "Remove SICOMBridgeWrapper Surrogate Complete"

    Private Const SURROGATE_OPERATION_ERROR As String = "Cannot install and remove COM Bridge Wrapper surrogate in the same operation"

    Private Const COM_DLLS_MESSAGE As String = "Register Original COM DLLs Complete"

    Private Const EXIT_MESSAGE As String = "Press Any Key"

    ''' <summary>
    ''' Main sets this True before parsing, and only the -V switch clears it.
    ''' </summary>
    Private gBlnRunSilent As Boolean

    Private gBlnInstallExcelPropagation As Boolean

    Private gBlnInstallCOMBridgeWrapperSurrogate As Boolean

    Private gBlnRemoveExcelPropagation As Boolean

    Private gBlnRemoveCOMBridgeWrapperSurrogate As Boolean

    Private gBlnRegisterOldCOMDLLs As Boolean

    Public Property RunSilent As Boolean
        Get
            Return gBlnRunSilent
        End Get
        Set(ByVal value As Boolean)
            gBlnRunSilent = value
        End Set
    End Property

    Public Property InstallExcelPropagation As Boolean
        Get
            Return gBlnInstallExcelPropagation
        End Get
        Set(ByVal value As Boolean)
            gBlnInstallExcelPropagation = value
        End Set
    End Property

    Public Property InstallCOMBridgeWrapperSurrogate As Boolean
        Get
            Return gBlnInstallCOMBridgeWrapperSurrogate
        End Get
        Set(ByVal value As Boolean)
            gBlnInstallCOMBridgeWrapperSurrogate = value
        End Set
    End Property

    Public Property RemoveExcelPropagation As Boolean
        Get
            Return gBlnRemoveExcelPropagation
        End Get
        Set(ByVal value As Boolean)
            gBlnRemoveExcelPropagation = value
        End Set
    End Property

    Public Property RemoveCOMBridgeWrapperSurrogate As Boolean
        Get
            Return gBlnRemoveCOMBridgeWrapperSurrogate
        End Get
        Set(ByVal value As Boolean)
            gBlnRemoveCOMBridgeWrapperSurrogate = value
        End Set
    End Property

    Public Property RegisterOldCOMDLLs As Boolean
        Get
            Return gBlnRegisterOldCOMDLLs
        End Get
        Set(ByVal value As Boolean)
            gBlnRegisterOldCOMDLLs = value
        End Set
    End Property


    Public Sub Main(ByVal args() As String)
        Dim blnStart As Boolean

        'Default mode is silent
        blnStart = True

        Try
            RunSilent = True

            'No installations by default
            InstallExcelPropagation = False

            ' With no arguments every flag stays False, so nothing runs and, being silent, the
            ' program exits at once.
            If args.Length > 0 Then
                blnStart = ProcessArgs(args)
            End If

            ' A False result from ProcessArgs, from a trust switch or a conflicting pair, skips
            ' every operation below.
            If blnStart Then
                ' Operations run in this order whatever the order of switches on the command line.
                ' An install and a remove of the same item never both reach here because
                ' ProcessArgs rejects that pair.
                If InstallExcelPropagation Then
                    ExcelPropagation.InstallExcelPropagationEntries()
                    If Not RunSilent Then
                        Console.WriteLine(EXCEL_INSTALL_MESSAGE)
                    End If
                End If

                If InstallCOMBridgeWrapperSurrogate Then
                    COMSurrogate.RegisterCOMBridgeWrapperSurrogate()
                    If Not RunSilent Then
                        Console.WriteLine(SURROGATE_INSTALL_MESSAGE)
                    End If
                End If

                If RemoveExcelPropagation Then
                    ExcelPropagation.RemoveExcelPropagationEntries()
                    If Not RunSilent Then
                        Console.WriteLine(EXCEL_REMOVE_MESSAGE)
                    End If
                End If

                If RemoveCOMBridgeWrapperSurrogate Then
                    COMSurrogate.UnRegisterCOMBridgeWrapperSurrogate()
                    If Not RunSilent Then
                        Console.WriteLine(SURROGATE_REMOVE_MESSAGE)
                    End If
                End If

                If RegisterOldCOMDLLs Then
                    ' The silent flag is passed through to the restore routine as well.
                    COMDLLRegistration.RestoreCOMRegistration(RunSilent)
                    If Not RunSilent Then
                        Console.WriteLine(COM_DLLS_MESSAGE)
                    End If
                End If

                ' The key wait keeps a verbose console window open until the user responds.
                If Not RunSilent Then
                    Console.WriteLine()
                    Console.WriteLine(EXIT_MESSAGE)
                    Console.ReadLine()
                End If

            End If

        Catch ex As Exception
            ' An exception from any operation stops the remaining ones. The message box is shown
            ' even in silent mode.
            LogError(ex.Message)
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, "ZaldeTia")

        End Try

    End Sub

    ''' <summary>
    ''' Returns False when a trust switch was given or when both install and remove of the same item
    ''' were requested. Main then runs no operation.
    ''' </summary>
    Private Function ProcessArgs(ByVal args() As String) As Boolean

        Dim blnStart As Boolean = True

        For Each strParam As String In args
            ' Matching is exact after trimming, so case matters, unknown switches are ignored and
            ' a repeated switch only sets the same flag again.
            Select Case Trim(strParam)
                Case "-V"
                    RunSilent = False

                Case "-EXCEL"
                    InstallExcelPropagation = True

                Case "-SURROGATE"
                    InstallCOMBridgeWrapperSurrogate = True

                Case "-UEXCEL"
                    RemoveExcelPropagation = True

                Case "-USURROGATE"
                    RemoveCOMBridgeWrapperSurrogate = True

                Case "-RESTORECOM"
                    RegisterOldCOMDLLs = True

                Case "-TRUSTALL"
                    'trust all assemblies
                    SetTrustLevel(True)
                    ' The trust settings are written immediately during parsing, so they take
                    ' effect even when later conflict checks fail. For example, "-TRUSTALL -EXCEL"
                    ' writes the trust values and then skips the Excel install.
                    blnStart = False

                Case "-TRUSTRESET"
                    SetTrustLevel(False)
                    blnStart = False

            End Select

        Next

        ' Example: "-EXCEL -UEXCEL" sets both flags, logs this message and returns False, so
        ' neither operation runs.
        If InstallExcelPropagation And RemoveExcelPropagation Then
            LogError(EXCEL_OPERATION_ERROR)
            blnStart = False
        End If

        If InstallCOMBridgeWrapperSurrogate And RemoveCOMBridgeWrapperSurrogate Then
            LogError(SURROGATE_OPERATION_ERROR)
            blnStart = False
        End If

        Return blnStart

    End Function

    ''' <summary>
    ''' All five zone values are rewritten every time, and only Internet and UntrustedSites differ
    ''' between the two modes. Errors such as lacking write access to HKLM go to standard error and are not
    ''' rethrown.
    ''' </summary>
    Private Sub SetTrustLevel(trustAll As Boolean)

        Try
            Dim regKey As String
            Dim myKey As RegistryKey

            regKey = "SOFTWARE\MICROSOFT\.NETFramework\Security\" & _
                     "TrustManager\PromptingLevel"

            ' CreateSubKey opens the key for writing and creates it if it is absent. Writing under
            ' HKLM normally needs administrative rights, and a failure lands in the Catch below.
            myKey = Registry.LocalMachine.CreateSubKey(regKey)

            myKey.SetValue("MyComputer", "Enabled")
            myKey.SetValue("LocalIntranet", "Enabled")
            If trustAll Then
                myKey.SetValue("Internet", "Enabled")
                myKey.SetValue("UntrustedSites", "Enabled")
            Else
                myKey.SetValue("Internet", "AuthenticodeRequired")
                myKey.SetValue("UntrustedSites", "Disabled")
            End If
            myKey.SetValue("TrustedSites", "Enabled")

            myKey.Close()

        Catch ex As Exception
            LogError(ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Writing to standard error keeps these messages visible even when silent mode suppresses
    ''' other console output.
    ''' </summary>
    Private Sub LogError(ByVal message As String)

        Console.Error.WriteLine(message)

    End Sub


End Module
