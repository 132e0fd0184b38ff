<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucALScopeManager
   Inherits System.Windows.Forms.UserControl

   'UserControl overrides dispose to clean up the component list.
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

   'Required by the Windows Form Designer
   Private components As System.ComponentModel.IContainer

   'NOTE: The following procedure is required by the Windows Form Designer
   'It can be modified using the Windows Form Designer.  
   'Do not modify it using the code editor.
   <System.Diagnostics.DebuggerStepThrough()> _
   Private Sub InitializeComponent()
        Me.spltScope = New System.Windows.Forms.SplitContainer()
        Me.lblObject = New System.Windows.Forms.Label()
        Me.tvwObjects = New System.Windows.Forms.TreeView()
        Me.lblScope = New System.Windows.Forms.Label()
        Me.lstObjectScope = New System.Windows.Forms.ListView()
        Me.spltScope.Panel1.SuspendLayout()
        Me.spltScope.Panel2.SuspendLayout()
        Me.spltScope.SuspendLayout()
        Me.SuspendLayout()
        '
        'spltScope
        '
        Me.spltScope.Dock = System.Windows.Forms.DockStyle.Fill
        Me.spltScope.Location = New System.Drawing.Point(0, 0)
        Me.spltScope.Name = "spltScope"
        '
        'spltScope.Panel1
        '
        Me.spltScope.Panel1.Controls.Add(Me.lblObject)
        Me.spltScope.Panel1.Controls.Add(Me.tvwObjects)
        '
        'spltScope.Panel2
        '
        Me.spltScope.Panel2.Controls.Add(Me.lblScope)
        Me.spltScope.Panel2.Controls.Add(Me.lstObjectScope)
        Me.spltScope.Size = New System.Drawing.Size(841, 561)
        Me.spltScope.SplitterDistance = 400
        Me.spltScope.TabIndex = 2
        '
        'lblObject
        '
        Me.lblObject.AutoSize = true
        Me.lblObject.Location = New System.Drawing.Point(3, 9)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(71, 13)
        Me.lblObject.TabIndex = 2
        Me.lblObject.Text = "Select Object"
        '
        'tvwObjects
        '
        Me.tvwObjects.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tvwObjects.Location = New System.Drawing.Point(0, 25)
        Me.tvwObjects.Name = "tvwObjects"
        Me.tvwObjects.Size = New System.Drawing.Size(400, 536)
        Me.tvwObjects.TabIndex = 1
        '
        'lblScope
        '
        Me.lblScope.AutoSize = true
        Me.lblScope.Location = New System.Drawing.Point(3, 9)
        Me.lblScope.Name = "lblScope"
        Me.lblScope.Size = New System.Drawing.Size(110, 13)
        Me.lblScope.TabIndex = 3
        Me.lblScope.Text = "Specify Object Scope"
        '
        'lstObjectScope
        '
        Me.lstObjectScope.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstObjectScope.CheckBoxes = true
        Me.lstObjectScope.Location = New System.Drawing.Point(0, 25)
        Me.lstObjectScope.Name = "lstObjectScope"
        Me.lstObjectScope.Size = New System.Drawing.Size(437, 536)
        Me.lstObjectScope.TabIndex = 2
        Me.lstObjectScope.UseCompatibleStateImageBehavior = false
        Me.lstObjectScope.View = System.Windows.Forms.View.List
        '
        'ucALScopeManager
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.spltScope)
        Me.Name = "ucALScopeManager"
        Me.Size = New System.Drawing.Size(841, 561)
        Me.spltScope.Panel1.ResumeLayout(false)
        Me.spltScope.Panel1.PerformLayout
        Me.spltScope.Panel2.ResumeLayout(false)
        Me.spltScope.Panel2.PerformLayout
        Me.spltScope.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub

   Friend WithEvents spltScope As System.Windows.Forms.SplitContainer
   Friend WithEvents tvwObjects As System.Windows.Forms.TreeView
   Friend WithEvents lstObjectScope As System.Windows.Forms.ListView
   Friend WithEvents lblObject As System.Windows.Forms.Label
   Friend WithEvents lblScope As System.Windows.Forms.Label

End Class
