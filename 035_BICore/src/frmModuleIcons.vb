Option Strict Off
Option Explicit On

' The module icon forms: like frmCommunity, each holds no logic and only carries the icon of one
' module, which CIntegrator reads from it (the form is closed straight after).

Friend Class frmBICore
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Me.Text = "Core Icon Form"
        Me.Name = "frmBICore"
    End Sub
End Class

Friend Class frmConnector
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Me.Text = "Connector Icon Form"
        Me.Name = "frmConnector"
    End Sub
End Class

Friend Class frmReportManager
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Me.Text = "Report Manager Icon Form"
        Me.Name = "frmReportManager"
    End Sub
End Class

Friend Class frmReportViewer
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Me.Text = "Report Viewer Icon Form"
        Me.Name = "frmReportViewer"
    End Sub
End Class

Friend Class frmOLAPManager
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Me.Text = "OLAP Manager Icon Form"
        Me.Name = "frmOLAPManager"
    End Sub
End Class

Friend Class frmLicenseManager
    Inherits System.Windows.Forms.Form
    Public Sub New()
        Me.Text = "License Manager Icon Form"
        Me.Name = "frmLicenseManager"
    End Sub
End Class
