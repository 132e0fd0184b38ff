Partial Public Class WhatIfForms

    Friend WithEvents border As Global.System.Windows.Controls.Border

    Friend WithEvents gridMain As Global.System.Windows.Controls.Grid

    Friend WithEvents gridData As Global.System.Windows.Controls.Grid

    Friend WithEvents lstGroups As Global.System.Windows.Controls.ListBox

    Friend WithEvents lstColumnHeaders As Global.System.Windows.Controls.ListBox

    Friend WithEvents lstColumnData As Global.System.Windows.Controls.ListBox

    Friend WithEvents btnReset As Global.System.Windows.Controls.Button

End Class
