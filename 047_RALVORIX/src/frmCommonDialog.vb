''' <summary>
''' Form whose openDialog member GetFileName configures, shows and then disposes.
''' </summary>
Public Class frmCommonDialog

End Class
