Partial Public Class WhatIf

    Friend WithEvents gridHeader As Global.System.Windows.Controls.Grid

    Friend WithEvents btnClose As Global.System.Windows.Controls.Button

    Friend WithEvents btnMinimize As Global.System.Windows.Controls.Button

    Friend WithEvents btnReset As Global.System.Windows.Controls.Button

End Class
