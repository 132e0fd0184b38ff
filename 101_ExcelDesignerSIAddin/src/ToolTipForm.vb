''' <summary>
''' A Tooltip for the UserFunctionEditor
''' </summary>
''' <remarks></remarks>
Public Class ToolTipForm

    Public Sub New(ByVal ToolTip As String, ByVal Duration As Integer, ByVal Left As Long, ByVal Top As Long)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The interval is in milliseconds and must be at least 1, or Timer throws. The designer
        ' already enabled the timer, so the interval is set before it is enabled again here.
        Timer1.Interval = Duration
        Timer1.Enabled = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Left = CInt(Left)
        Me.Top = CInt(Top)
        Label1.Text = ToolTip

    End Sub

    ''' <summary>
    ''' The first tick closes the form, so the tooltip shows for one Duration.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.Close()
    End Sub

End Class
