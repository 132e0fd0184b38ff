''' <summary>
''' An empty form class: its body adds no members or behaviour.
''' </summary>
Public Class frmCommonDialog

End Class
