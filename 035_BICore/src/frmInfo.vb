Partial Friend Class frmInfo
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		' Opening the info window also shows the MDI main window it is parented to.
		Me.MdiParent = mdiMain
		mdiMain.Show()
	End Sub
End Class
