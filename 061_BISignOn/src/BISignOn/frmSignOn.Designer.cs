using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using BISignOn.Properties;
namespace BISignOn
{
    partial class frmSignOn
    {
        /// <summary>
        ///  Required designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary>
        ///  Clean up any resources being used.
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
        ///  Required method for Designer support - do not modify
        ///  the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            ComponentResourceManager resources = new ComponentResourceManager(typeof(frmSignOn));
            this.tabSignOn = new System.Windows.Forms.TabControl();
            this.tabAlcSignOn = new System.Windows.Forms.TabPage();
            this.chkSaveAppDetails = new System.Windows.Forms.CheckBox();
            this.lblHintAppDesc = new System.Windows.Forms.Label();
            this.txtAppdesc = new System.Windows.Forms.TextBox();
            this.tabDBConnect = new System.Windows.Forms.TabPage();
            this.chkSaveDatabaseDetails = new System.Windows.Forms.CheckBox();
            this.lblHintDBDesc = new System.Windows.Forms.Label();
            this.txtDbDesc = new System.Windows.Forms.TextBox();
            this.tabRepository = new System.Windows.Forms.TabPage();
            this.lblHintReposDesc = new System.Windows.Forms.Label();
            this.txtRepositoryDesc = new System.Windows.Forms.TextBox();
            this.tabSignOn.SuspendLayout();
            this.tabAlcSignOn.SuspendLayout();
            this.tabDBConnect.SuspendLayout();
            this.tabRepository.SuspendLayout();
            this.SuspendLayout();
            //
            // tabSignOn
            //
            this.tabSignOn.Controls.Add(this.tabAlcSignOn);
            this.tabSignOn.Controls.Add(this.tabDBConnect);
            this.tabSignOn.Controls.Add(this.tabRepository);
            this.tabSignOn.Location = new System.Drawing.Point(12, 12);
            this.tabSignOn.Name = "tabSignOn";
            this.tabSignOn.SelectedIndex = 0;
            this.tabSignOn.Size = new System.Drawing.Size(429, 369);
            this.tabSignOn.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight;
            this.tabSignOn.TabIndex = 0;
            //
            // tabAlcSignOn
            //
            this.tabAlcSignOn.AllowDrop = true;
            this.tabAlcSignOn.Controls.Add(this.chkSaveAppDetails);
            this.tabAlcSignOn.Controls.Add(this.lblHintAppDesc);
            this.tabAlcSignOn.Controls.Add(this.txtAppdesc);
            this.tabAlcSignOn.Location = new System.Drawing.Point(4, 22);
            this.tabAlcSignOn.Name = "tabAlcSignOn";
            this.tabAlcSignOn.Padding = new System.Windows.Forms.Padding(3);
            this.tabAlcSignOn.Size = new System.Drawing.Size(421, 343);
            this.tabAlcSignOn.TabIndex = 1;
            this.tabAlcSignOn.Text = "Application Details";
            this.tabAlcSignOn.UseVisualStyleBackColor = true;
            //
            // chkSaveAppDetails
            //
            this.chkSaveAppDetails.AutoSize = true;
            this.chkSaveAppDetails.Location = new System.Drawing.Point(228, 209);
            this.chkSaveAppDetails.Name = "chkSaveAppDetails";
            this.chkSaveAppDetails.Size = new System.Drawing.Size(15, 14);
            this.chkSaveAppDetails.TabIndex = 2;
            this.chkSaveAppDetails.UseVisualStyleBackColor = true;
            this.chkSaveAppDetails.Visible = false;
            //
            // lblHintAppDesc
            //
            this.lblHintAppDesc.AutoSize = true;
            this.lblHintAppDesc.Location = new System.Drawing.Point(6, 232);
            this.lblHintAppDesc.Name = "lblHintAppDesc";
            this.lblHintAppDesc.Size = new System.Drawing.Size(32, 13);
            this.lblHintAppDesc.TabIndex = 1;
            this.lblHintAppDesc.Text = "Hint: ";
            //
            // txtAppdesc
            //
            this.txtAppdesc.Location = new System.Drawing.Point(9, 248);
            this.txtAppdesc.Multiline = true;
            this.txtAppdesc.Name = "txtAppdesc";
            this.txtAppdesc.ReadOnly = true;
            this.txtAppdesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtAppdesc.Size = new System.Drawing.Size(376, 85);
            this.txtAppdesc.TabIndex = 0;
            this.txtAppdesc.Visible = false;
            //
            // tabDBConnect
            //
            this.tabDBConnect.Controls.Add(this.chkSaveDatabaseDetails);
            this.tabDBConnect.Controls.Add(this.lblHintDBDesc);
            this.tabDBConnect.Controls.Add(this.txtDbDesc);
            this.tabDBConnect.Location = new System.Drawing.Point(4, 22);
            this.tabDBConnect.Name = "tabDBConnect";
            this.tabDBConnect.Padding = new System.Windows.Forms.Padding(3);
            this.tabDBConnect.Size = new System.Drawing.Size(421, 343);
            this.tabDBConnect.TabIndex = 0;
            this.tabDBConnect.Text = "Database Connection Details";
            this.tabDBConnect.UseVisualStyleBackColor = true;
            //
            // chkSaveDatabaseDetails
            //
            this.chkSaveDatabaseDetails.AutoSize = true;
            this.chkSaveDatabaseDetails.Location = new System.Drawing.Point(206, 208);
            this.chkSaveDatabaseDetails.Name = "chkSaveDatabaseDetails";
            this.chkSaveDatabaseDetails.Size = new System.Drawing.Size(15, 14);
            this.chkSaveDatabaseDetails.TabIndex = 3;
            this.chkSaveDatabaseDetails.UseVisualStyleBackColor = true;
            this.chkSaveDatabaseDetails.Visible = false;
            //
            // lblHintDBDesc
            //
            this.lblHintDBDesc.AutoSize = true;
            this.lblHintDBDesc.Location = new System.Drawing.Point(6, 232);
            this.lblHintDBDesc.Name = "lblHintDBDesc";
            this.lblHintDBDesc.Size = new System.Drawing.Size(32, 13);
            this.lblHintDBDesc.TabIndex = 2;
            this.lblHintDBDesc.Text = "Hint: ";
            //
            // txtDbDesc
            //
            this.txtDbDesc.AccessibleRole = AccessibleRole.None;
            this.txtDbDesc.Location = new System.Drawing.Point(9, 248);
            this.txtDbDesc.Multiline = true;
            this.txtDbDesc.Name = "txtDbDesc";
            this.txtDbDesc.ReadOnly = true;
            this.txtDbDesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtDbDesc.Size = new System.Drawing.Size(376, 85);
            this.txtDbDesc.TabIndex = 1;
            this.txtDbDesc.Visible = false;
            //
            // tabRepository
            //
            this.tabRepository.Controls.Add(this.lblHintReposDesc);
            this.tabRepository.Controls.Add(this.txtRepositoryDesc);
            this.tabRepository.Location = new System.Drawing.Point(4, 22);
            this.tabRepository.Name = "tabRepository";
            this.tabRepository.Size = new System.Drawing.Size(421, 343);
            this.tabRepository.TabIndex = 2;
            this.tabRepository.Text = "Report Repository";
            this.tabRepository.UseVisualStyleBackColor = true;
            //
            // lblHintReposDesc
            //
            this.lblHintReposDesc.AutoSize = true;
            this.lblHintReposDesc.Location = new System.Drawing.Point(7, 213);
            this.lblHintReposDesc.Name = "lblHintReposDesc";
            this.lblHintReposDesc.Size = new System.Drawing.Size(32, 13);
            this.lblHintReposDesc.TabIndex = 3;
            this.lblHintReposDesc.Text = "Hint: ";
            //
            // txtRepositoryDesc
            //
            this.txtRepositoryDesc.Location = new System.Drawing.Point(10, 229);
            this.txtRepositoryDesc.Multiline = true;
            this.txtRepositoryDesc.Name = "txtRepositoryDesc";
            this.txtRepositoryDesc.ReadOnly = true;
            this.txtRepositoryDesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            this.txtRepositoryDesc.Size = new System.Drawing.Size(376, 85);
            this.txtRepositoryDesc.TabIndex = 2;
            this.txtRepositoryDesc.Visible = false;
            //
            // frmSignOn
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(453, 421);
            this.Controls.Add(this.tabSignOn);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmSignOn";
            this.Text = "Sign On";
            this.Load += new System.EventHandler(this.Form1_Load);
            this.tabSignOn.ResumeLayout(false);
            this.tabAlcSignOn.ResumeLayout(false);
            this.tabAlcSignOn.PerformLayout();
            this.tabDBConnect.ResumeLayout(false);
            this.tabDBConnect.PerformLayout();
            this.tabRepository.ResumeLayout(false);
            this.tabRepository.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private TabControl tabSignOn;
        private TabPage tabDBConnect;
        private TabPage tabAlcSignOn;
        private TabPage tabRepository;
        private TextBox txtAppdesc;
        private TextBox txtDbDesc;
        private TextBox txtRepositoryDesc;
        private Label lblHintAppDesc;
        private Label lblHintDBDesc;
        private Label lblHintReposDesc;
        private CheckBox chkSaveAppDetails;
        private CheckBox chkSaveDatabaseDetails;
    }
}
