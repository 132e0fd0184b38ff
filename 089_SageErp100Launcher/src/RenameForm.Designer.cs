namespace Sage.Erp100.Launcher
{
    partial class RenameForm
    {
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RenameForm));
            this.renameEdit = new DevExpress.XtraEditors.TextEdit();
            ((System.ComponentModel.ISupportInitialize)(this.renameEdit.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // renameEdit
            // 
            this.renameEdit.Location = new System.Drawing.Point(1, 1);
            this.renameEdit.Name = "renameEdit";
            this.renameEdit.Size = new System.Drawing.Size(100, 20);
            this.renameEdit.TabIndex = 0;
            this.renameEdit.KeyDown += new System.Windows.Forms.KeyEventHandler(this.RenameEditKeyDown);
            // 
            // Appearance.Options
            //
            this.Appearance.Options.UseFont = true;
            // 
            // RenameForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.ClientSize = new System.Drawing.Size(284, 23);
            this.ControlBox = false;
            this.Controls.Add(this.renameEdit);
            this.Font = new System.Drawing.Font("Segoe UI", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "RenameForm";
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
            this.Deactivate += new System.EventHandler(this.RenameFormDeactivate);
            this.Load += new System.EventHandler(this.RenameFormLoad);
            this.SizeChanged += new System.EventHandler(this.RenameFormSizeChanged);
            ((System.ComponentModel.ISupportInitialize)(this.renameEdit.Properties)).EndInit();
            this.ResumeLayout(false);
        }

        #endregion

        private DevExpress.XtraEditors.TextEdit renameEdit;
    }
}
