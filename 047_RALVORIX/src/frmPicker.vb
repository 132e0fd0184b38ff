''' <summary>
''' A list of items to pick from (ucALSelectDSN lists the data sources in it).
''' </summary>
Public Class frmPicker
    Inherits System.Windows.Forms.Form
    Friend WithEvents ListView1 As ListView

    Public Sub New()
        MyBase.New()
        ListView1 = New ListView
        ListView1.View = View.List
        ListView1.Dock = DockStyle.Fill
        Me.Controls.Add(ListView1)
        Me.Text = "Select"
        Me.Size = New System.Drawing.Size(300, 300)
    End Sub
End Class
