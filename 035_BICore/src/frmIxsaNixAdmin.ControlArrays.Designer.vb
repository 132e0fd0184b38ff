Partial Class frmIxsaNixAdmin
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents lblField As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents lstDisplay As Microsoft.VisualBasic.Compatibility.VB6.ListViewArray
	Public WithEvents lstField As Microsoft.VisualBasic.Compatibility.VB6.ListViewArray
	Public WithEvents mnuCustomX As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuMainEditX As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuMainHelpX As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuMainInstanceX As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuMainReportX As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents mnuToolsX As Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray
	Public WithEvents picField As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray
	Public WithEvents rtfField As Microsoft.VisualBasic.Compatibility.VB6.RichTextBoxArray
	Public WithEvents rtfFieldMulti As Microsoft.VisualBasic.Compatibility.VB6.RichTextBoxArray
	Public WithEvents txtField As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents txtFieldDecimal As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents txtFieldDigits As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
	Public WithEvents txtFieldMulti As Microsoft.VisualBasic.Compatibility.VB6.TextBoxArray
#End Region
End Class
