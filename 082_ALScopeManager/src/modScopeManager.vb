' Provides the entry point, which parses command-line arguments into shared globals before the
' main form is created, plus common message-box error helpers. The form's constructor reads
' gstrConn, so ParseCommandLine must finish first; a parsing failure shows the error and returns
' from Main without starting the message loop.
Option Strict On
Option Explicit On
Imports System.Globalization
Imports System.Threading

Module modScopeManager

    Public gstrConn As String
    Public gblnLoaded As Boolean

    ''' <summary>
    ''' These prefixes are matched anywhere inside each argument, and the prefix text is then
    ''' removed to leave the value.
    ''' </summary>
    Public Const CONST_TenantCodeSearch As String = "-TENANTCODE="
    Public Const CONST_RepositoryPathSearch As String = "-REPOS="
    Public Const CONST_AppCore As String = "-APP="
    Public Const CONST_UICulture As String = "-CULTURE="
    Public gStrTenantCode As String
    Public gStrRepositoryPath As String
    Public gStrAppCore As String
    Public gStrUICulture As String


    <STAThread()>
    Public Sub Main()
        Application.EnableVisualStyles()
        Try
            ParseCommandLine()
        Catch ex As Exception
            HandleError(ex)
            Exit Sub
        End Try
        Application.Run(New frmScopeManager())
    End Sub

    Public Sub HandleError(ByVal ex As System.Exception)
        MessageBox.Show(ex.Message, My.Resources.Resources.GENERAL_ERROR, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ''' <summary>
    ''' Meant for user mistakes rather than faults: same message text, but with the general header
    ''' and an information icon.
    ''' </summary>
    Public Sub HandleUserError(ByVal ex As System.Exception)
        MessageBox.Show(ex.Message, My.Resources.Resources.GENERAL_MESSAGE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Friend Sub ParseCommandLine()

        Dim iCount As Long = 0
        gStrTenantCode = ""
        gStrRepositoryPath = ""
        gStrAppCore = ""

        ' Without any -REPOS marker, the whole raw command line is taken as the connection string;
        ' for example, a single unflagged path argument becomes gstrConn as is.
        If Not Command().Contains("-REPOS") Then
            gstrConn = Command()
            Exit Sub
        End If

        For Each command As String In My.Application.CommandLineArgs

            If command.Contains(CONST_TenantCodeSearch) Then
                ' Replace removes every occurrence of the prefix, so -TENANTCODE=T01 yields T01;
                ' an argument containing several prefixes sets each matching global.
                gStrTenantCode = command.Replace(CONST_TenantCodeSearch, "")
            End If
            If command.Contains(CONST_RepositoryPathSearch) Then
                gstrConn = command.Replace(CONST_RepositoryPathSearch, "")
            End If
            If command.Contains(CONST_AppCore) Then
                gStrAppCore = command.Replace(CONST_AppCore, "")
            End If
            If command.Contains(CONST_UICulture) Then
                gStrUICulture = command.Replace(CONST_UICulture, "")
                ' Setting the culture here, before the form is built, makes its resource captions
                ' load in that language; an unknown culture name throws, and Main reports it.
                Thread.CurrentThread.CurrentUICulture = New CultureInfo(gStrUICulture)
            End If
            iCount = iCount + 1
        Next

        If gStrRepositoryPath <> "" Then
            If Not System.IO.File.Exists(gStrRepositoryPath) Then
                Throw New Exception("File not found :" + gStrRepositoryPath)
            End If
        End If
    End Sub
End Module

''' <summary>
''' Exception whose message is the localized no-item-selected text, so callers can raise it without
''' supplying a message.
''' </summary>
Public Class exNoneAssigned
    Inherits Exception

    Public Sub New()
        MyBase.New(My.Resources.Resources.NO_ITEM_SELECTED)
    End Sub
End Class
