Imports System.Windows.Controls
Imports Evdavia.NET.Publishing

Namespace Global.Evdavia.NET.WpfUi.Publishing

    ''' <summary>
    ''' Edits one distribution instruction (.rul file) in three tabs: e-mail (0), file save (1) and
    ''' FTP (2). Save writes the three parts back to the file.
    ''' </summary>
    Public Class ucPublishingDirective
        Inherits UserControl

        Private ReadOnly _directive As PublishingDirective
        Private ReadOnly _tabs As New TabControl
        Private ReadOnly _fileSave As ucFileSaveDirective
        Private ReadOnly _fileTransfer As ucFileTransfer

        Public ReadOnly Property EmailDirective As ucEmailMessage

        Public ReadOnly Property SelectedTabIndex As Integer
            Get
                Return _tabs.SelectedIndex
            End Get
        End Property

        Public Sub New(ByVal FileName As String)
            _directive = New PublishingDirective(FileName)
            EmailDirective = New ucEmailMessage(CType(_directive.EmaileDirective, EmailMessage)) With {.EmailIsEnabled = _directive.EmaileDirective.isEnabled}
            _fileSave = New ucFileSaveDirective(CType(_directive.DirectoryDirective, DirectoryFileSaveDirective)) With {.FileSaveIsEnabled = _directive.DirectoryDirective.isEnabled}
            _fileTransfer = New ucFileTransfer(CType(_directive.FTPDirective, FTPDirective)) With {.FileTransferIsEnabled = _directive.FTPDirective.isEnabled}
            _tabs.Items.Add(New TabItem With {.Header = MeldeRen.modResource.GetResValue("PUBLISHUI_TAB_EMAIL", "E-mail"), .Content = EmailDirective})
            _tabs.Items.Add(New TabItem With {.Header = MeldeRen.modResource.GetResValue("PUBLISHUI_TAB_FILE", "File"), .Content = _fileSave})
            _tabs.Items.Add(New TabItem With {.Header = MeldeRen.modResource.GetResValue("PUBLISHUI_TAB_FTP", "FTP"), .Content = _fileTransfer})
            _tabs.SelectedIndex = 0
            Content = _tabs
        End Sub

        Public Function Save() As Boolean
            _directive.EmaileDirective = EmailDirective.Email
            _directive.DirectoryDirective = _fileSave.Directive
            _directive.FTPDirective = _fileTransfer.Directive
            _directive.Save()
            Return True
        End Function

    End Class

End Namespace
