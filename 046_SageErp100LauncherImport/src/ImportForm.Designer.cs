namespace Sage.Erp100.Launcher.Import
{
    partial class ImportForm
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ImportForm));
            this.btnCancel = new DevExpress.XtraEditors.SimpleButton();
            this.btnImport = new DevExpress.XtraEditors.SimpleButton();
            this.lblImport = new DevExpress.XtraEditors.LabelControl();
            this.cbButtons = new DevExpress.XtraEditors.CheckEdit();
            this.cbPublic = new DevExpress.XtraEditors.CheckEdit();
            this.cbPrivate = new DevExpress.XtraEditors.CheckEdit();
            ((System.ComponentModel.ISupportInitialize)(this.cbButtons.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPublic.Properties)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPrivate.Properties)).BeginInit();
            this.SuspendLayout();
            // 
            // btnCancel
            // 
            this.btnCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnCancel.Appearance.Font = new System.Drawing.Font("Segoe UI", 9.75F);
            this.btnCancel.Appearance.Options.UseFont = true;
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(267, 188);
            this.btnCancel.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(87, 30);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.Click += new System.EventHandler(this.OnCancelClick);
            // 
            // btnImport
            // 
            this.btnImport.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnImport.Appearance.Font = new System.Drawing.Font("Segoe UI", 9.75F);
            this.btnImport.Appearance.Options.UseFont = true;
            this.btnImport.Enabled = false;
            this.btnImport.Location = new System.Drawing.Point(172, 188);
            this.btnImport.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.btnImport.Name = "btnImport";
            this.btnImport.Size = new System.Drawing.Size(87, 30);
            this.btnImport.TabIndex = 3;
            this.btnImport.Text = "Import";
            this.btnImport.Click += new System.EventHandler(this.OnImportClick);
            // 
            // lblImport
            // 
            this.lblImport.Appearance.Font = new System.Drawing.Font("Segoe UI", 9.75F);
            this.lblImport.Location = new System.Drawing.Point(13, 13);
            this.lblImport.Name = "lblImport";
            this.lblImport.Size = new System.Drawing.Size(337, 17);
            this.lblImport.TabIndex = 5;
            this.lblImport.Text = "Select the Classic Desktop customizations to be imported.";
            // 
            // cbButtons
            // 
            this.cbButtons.Location = new System.Drawing.Point(13, 47);
            this.cbButtons.Name = "cbButtons";
            this.cbButtons.Properties.Appearance.Font = new System.Drawing.Font("Segoe UI", 9.75F);
            this.cbButtons.Properties.Appearance.Options.UseFont = true;
            this.cbButtons.Properties.Caption = "Custom Button Bar";
            this.cbButtons.Size = new System.Drawing.Size(341, 21);
            this.cbButtons.TabIndex = 6;
            this.cbButtons.CheckedChanged += new System.EventHandler(this.OnCheckChange);
            // 
            // cbPublic
            // 
            this.cbPublic.Location = new System.Drawing.Point(13, 74);
            this.cbPublic.Name = "cbPublic";
            this.cbPublic.Properties.Appearance.Font = new System.Drawing.Font("Segoe UI", 9.75F);
            this.cbPublic.Properties.Appearance.Options.UseFont = true;
            this.cbPublic.Properties.Caption = "Public My Tasks";
            this.cbPublic.Size = new System.Drawing.Size(341, 21);
            this.cbPublic.TabIndex = 7;
            this.cbPublic.CheckedChanged += new System.EventHandler(this.OnCheckChange);
            // 
            // cbPrivate
            // 
            this.cbPrivate.Location = new System.Drawing.Point(13, 101);
            this.cbPrivate.Name = "cbPrivate";
            this.cbPrivate.Properties.Appearance.Font = new System.Drawing.Font("Segoe UI", 9.75F);
            this.cbPrivate.Properties.Appearance.Options.UseFont = true;
            this.cbPrivate.Properties.Caption = "Private My Tasks";
            this.cbPrivate.Size = new System.Drawing.Size(341, 21);
            this.cbPrivate.TabIndex = 8;
            this.cbPrivate.CheckedChanged += new System.EventHandler(this.OnCheckChange);
            // 
            // ImportForm
            // 
            this.AcceptButton = this.btnImport;
            this.AccessibleName = "Import Form";
            this.Appearance.Options.UseFont = true;
            this.AutoScaleDimensions = new System.Drawing.SizeF(7F, 17F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(371, 231);
            this.Controls.Add(this.cbPrivate);
            this.Controls.Add(this.cbPublic);
            this.Controls.Add(this.cbButtons);
            this.Controls.Add(this.lblImport);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnImport);
            this.DoubleBuffered = true;
            this.Font = new System.Drawing.Font("Segoe UI", 9.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Margin = new System.Windows.Forms.Padding(3, 4, 3, 4);
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ImportForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Desktop Customization Import";
            this.Load += new System.EventHandler(this.OnImportFormLoad);
            ((System.ComponentModel.ISupportInitialize)(this.cbButtons.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPublic.Properties)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.cbPrivate.Properties)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        #endregion

        private DevExpress.XtraEditors.SimpleButton btnCancel;
        private DevExpress.XtraEditors.SimpleButton btnImport;
        private DevExpress.XtraEditors.LabelControl lblImport;
        private DevExpress.XtraEditors.CheckEdit cbButtons;
        private DevExpress.XtraEditors.CheckEdit cbPublic;
        private DevExpress.XtraEditors.CheckEdit cbPrivate;
    }
}
