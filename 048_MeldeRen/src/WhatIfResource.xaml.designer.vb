Partial Public Class WhatIfResource
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents btnReset As Global.System.Windows.Controls.Button

End Class
