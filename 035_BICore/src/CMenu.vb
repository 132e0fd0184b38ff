' Holds a menu's name, late-bound context and parent, and its ToolStripMenuItem.
Option Strict Off
Option Explicit On

Friend Class CMenu
    Public Name As String
    Public ContextObjects As Object
    Public NegiotiatedParentMenu As Object
    Public MMe As System.Windows.Forms.ToolStripMenuItem
End Class
