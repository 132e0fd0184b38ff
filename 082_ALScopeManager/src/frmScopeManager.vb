' Hosts the scope manager control in a localized main window and handles its Close, Help and About
' menu actions. The constructor relies on the module's Main having parsed the command line first,
' since an empty connection string aborts the whole process. Help and About both find their
' targets by walking up from the application's base directory and probing for executables, so the
' folder layout decides which menu actions work.
Option Explicit On
Imports System.Diagnostics.Process
Public Class frmScopeManager

    Private WithEvents mucScopeManager As ucALScopeManager

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Try
            ' Main runs ParseCommandLine before constructing this form, so an empty value here
            ' means no usable arguments were passed; the catch below shows the message and ends
            ' the process.
            If String.IsNullOrEmpty(gstrConn) Then
                Throw New Exception(My.Resources.NO_PARAMETERS)
            End If
            ' Captions are applied from resources after InitializeComponent, so any UI culture set
            ' during command-line parsing takes effect here.
            Me.Text = My.Resources.FORM_CAPTION
            Me.btnClose.Text = My.Resources.BTNCLOSE
            Me.CloseToolStripMenuItem.Text = My.Resources.FILE_CLOSE
            Me.FileToolStripMenuItem.Text = My.Resources.FILE_MENU_TEXT
            Me.HelpToolStripMenuItem.Text = My.Resources.HELP_MENU_TEXT
            Me.ContentsToolStripMenuItem.Text = My.Resources.HELP_CONTENTS
            Me.AboutToolStripMenuItem.Text = My.Resources.HELP_ABOUT

            mucScopeManager = New ucALScopeManager
            mucScopeManager.Visible = True
            mucScopeManager.Dock = DockStyle.Fill
            Me.panelMain.Controls.Add(mucScopeManager)

            mucScopeManager.SelectFirstObjecT()
            ' When the core executable sits in the base folder, help is hidden; About then
            ' launches that executable instead of creating a COM object.
            If IsBICore() Then
                Me.HelpToolStripMenuItem.Visible = False
            End If
        Catch ex As Exception
            HandleError(ex)
            ' End terminates the process at once, so Application.Run in Main never shows a
            ' half-built form.
            Application.Exit()
            End
        End Try
    End Sub

    Private Sub frmScopeManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        gblnLoaded = True
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub CloseToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub ContentsToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentsToolStripMenuItem.Click
        Dim strHelpFile As String
        Dim strpath = AppDomain.CurrentDomain.BaseDirectory

        ' BaseDirectory ends with a separator, so the trailing character is dropped and then two
        ' folder levels are cut: C:\A\B\C\ becomes C:\A\B\C, then C:\A\B, then C:\A, giving
        ' C:\A\Help\ as the help folder, one level above GetCoreBAseFolder's result.
        strpath = strpath.Substring(0, Len(strpath) - 1)
        strpath = strpath.Substring(0, strpath.LastIndexOf("\"))
        strpath = strpath.Substring(0, strpath.LastIndexOf("\"))
        strHelpFile = strpath + "\Help\BX56Aeng.chm"

        If System.IO.File.Exists(strHelpFile) Then
            Start(strHelpFile)
        Else
            MessageBox.Show(My.Resources.HELP_FILE_NOT_FOUND, My.Resources.GENERAL_MESSAGE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    Private Sub AboutToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AboutToolStripMenuItem.Click
        Dim objProduct As Object = Nothing

        Try
            ' Checks run in this order, so when several executables exist the first match wins; if
            ' none exists, nothing is shown.
            If IsAllaRixBI56() Then 'BX56
                ' The COM object is created by ProgID and its method is called late-bound, which
                ' needs Option Strict off in this file.
                objProduct = CreateObject("AllaRixBI56.Application")
                objProduct.ShowAboutEvdavia()
            ElseIf IsAllaRixBI55() Then 'BX55
                objProduct = CreateObject("AllaRixBI55.Application")
                objProduct.ShowAboutEvdavia()
            ElseIf IsBICore() Then 'Core
                Start(GetCoreBAseFolder() + "\BICORE.EXE", "ABOUT")
            End If
        Catch ex As Exception
            AppErrorHandler(ex.Message)
        Finally
            ' Runs on success or failure; in the core branch objProduct stays Nothing, so the
            ' release is skipped.
            ReleaseCOMObject(objProduct)
            GC.Collect()
            GC.Collect()
        End Try
    End Sub

    Private Function IsAllaRixBI56() As Boolean
        IsAllaRixBI56 = System.IO.File.Exists(GetCoreBAseFolder() + "\AllaRixBI56.exe")
    End Function

    Private Function IsAllaRixBI55() As Boolean
        IsAllaRixBI55 = System.IO.File.Exists(GetCoreBAseFolder() + "\AllaRixBI55.exe")
    End Function

    Private Function IsBICore() As Boolean
        IsBICore = System.IO.File.Exists(GetCoreBAseFolder() + "\BICORE.exe")
    End Function

    ''' <summary>
    ''' Same trimming as the help lookup but only one level up: C:\A\B\C\ gives C:\A\B. Either a
    ''' backslash or the platform separator is accepted as the cut point.
    ''' </summary>
    Private Function GetCoreBAseFolder() As String
        Dim strPath As String

        strPath = AppDomain.CurrentDomain.BaseDirectory
        strPath = strPath.Substring(0, Len(strPath) - 1)
        strPath = strPath.Substring(0, strPath.LastIndexOfAny({"\"c, IO.Path.DirectorySeparatorChar}))
        GetCoreBAseFolder = strPath
    End Function

    ''' <summary>
    ''' ByRef lets this clear the caller's variable, so the released object is not touched again
    ''' through it.
    ''' </summary>
    Public Sub ReleaseCOMObject(ByRef objCOM As Object)
        If Not objCOM Is Nothing Then
            System.Runtime.InteropServices.Marshal.ReleaseComObject(objCOM)
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(objCOM)
            objCOM = Nothing
            GC.Collect()
        End If
    End Sub

    Private Sub AppErrorHandler(ByVal Message As String)
        MessageBox.Show(Message, My.Resources.GENERAL_MESSAGE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
