''' <summary>
''' Form that modCommonDialog creates, shows and disposes on each call for its open-file and
''' folder-browser dialogs.
''' </summary>
Public Class frmCdlg
End Class
