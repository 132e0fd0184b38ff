namespace PelvaNia.Payroll.SyncClient
{
    partial class frmUserCredentials
    {
        private System.ComponentModel.IContainer components = null;
        private PeachtreeWebViewBrowser m_webBrowser;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.m_webBrowser = new PeachtreeWebViewBrowser();
            this.SuspendLayout();
            // 
            // m_webBrowser
            // 
            this.m_webBrowser.BrowserControl.AccessibleDescription = "Contoso Login Screen";
            this.m_webBrowser.BrowserControl.AccessibleName = "Login";
            this.m_webBrowser.BrowserControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_webBrowser.BrowserControl.Location = new System.Drawing.Point(0, 0);
            this.m_webBrowser.BrowserControl.Margin = new System.Windows.Forms.Padding(0);
            this.m_webBrowser.BrowserControl.MinimumSize = new System.Drawing.Size(800, 680);
            this.m_webBrowser.BrowserControl.Name = "m_webBrowser";
            this.m_webBrowser.BrowserControl.Size = new System.Drawing.Size(1050, 830);
            this.m_webBrowser.BrowserControl.TabIndex = 0;
            this.m_webBrowser.NavigationCompleted += new System.EventHandler<System.EventArgs>(this.webBrowser1_DocumentCompleted);
            // 
            // frmUserCredentials
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.ClientSize = new System.Drawing.Size(1050, 830);
            this.Controls.Add(this.m_webBrowser.BrowserControl);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
            this.MaximizeBox = true;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(816, 714);
            this.Name = "frmUserCredentials";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Load += new System.EventHandler(this.frmUserCredentials_Load);
            this.ResumeLayout(false);
        }
    }
}
