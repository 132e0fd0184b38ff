Imports System.Windows.Forms
Imports System.Drawing

Partial Public Class frmTraceDialog
    Inherits Form

#Region "Common"
    ''' <summary>
    ''' Only builds the designer layout; no other setup happens here.
    ''' </summary>
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
    End Sub

#End Region

End Class
