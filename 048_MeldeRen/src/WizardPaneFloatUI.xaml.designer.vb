Partial Public Class WizardPaneFloatUI

    Friend WithEvents btnOK As Global.System.Windows.Controls.Button

End Class
