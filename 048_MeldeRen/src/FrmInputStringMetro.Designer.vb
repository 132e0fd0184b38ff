<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmInputStringMetro
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.eleHostRepTreeBase = New System.Windows.Forms.Integration.ElementHost()
        Me.inputString = New MeldeRen.InputStringMetro()
        Me.SuspendLayout()
        '
        'eleHostRepTreeBase
        '
        Me.eleHostRepTreeBase.Dock = System.Windows.Forms.DockStyle.Fill
        Me.eleHostRepTreeBase.Location = New System.Drawing.Point(0, 0)
        Me.eleHostRepTreeBase.Name = "eleHostRepTreeBase"
        Me.eleHostRepTreeBase.Size = New System.Drawing.Size(304, 172)
        Me.eleHostRepTreeBase.TabIndex = 0
        Me.eleHostRepTreeBase.Text = "ElementHost1"
        Me.eleHostRepTreeBase.Child = Me.inputString
        '
        'frmInputStringMetro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(304, 172)
        Me.Controls.Add(Me.eleHostRepTreeBase)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.Name = "frmInputStringMetro"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Enter a Value"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents eleHostRepTreeBase As System.Windows.Forms.Integration.ElementHost
    Friend inputString As InputStringMetro
End Class
