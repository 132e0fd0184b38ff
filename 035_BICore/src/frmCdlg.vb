''' <summary>
''' Declares an empty Friend class that has no fields, members or behavior.
''' </summary>
Friend Class frmCdlg
End Class
