' Declares an assembly-scoped Windows Forms form that adds no members of its own.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports BICoreAPI.Core
Friend Class frmCommunity
	Inherits System.Windows.Forms.Form
End Class
