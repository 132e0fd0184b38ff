Friend Class IntelligenceMenuTaskPane
    Inherits System.Windows.Forms.UserControl

    Friend Sub Initialise()

    End Sub

    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' A modal message box appears every time the pane is constructed, and construction waits
        ' until it is dismissed.
        MessageBox.Show("initialized")

    End Sub

    Private Sub IntelligenceMenuTaskPane_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub
End Class
