' An empty form class that adds no members or behaviour of its own.
Namespace LORRITOR
Friend Class frmWindowIcon
	Inherits System.Windows.Forms.Form
End Class
End Namespace
