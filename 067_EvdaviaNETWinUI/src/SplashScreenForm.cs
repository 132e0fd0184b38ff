using System.Drawing;
using System.Windows.Forms;

namespace Evdavia.NET.WinUI
{
    /// <summary>
    /// The splash window: the Parent's image with one line of status text over its foot. It runs
    /// its own message loop on the thread that calls ShowSplashScreen; the other calls may come
    /// from any thread.
    /// </summary>
    partial class SplashScreenForm : Form
    {
        private Label lblStatus;

        public new Splash Parent { get; set; }

        public SplashScreenForm()
        {
            InitializeComponent();
        }

        private void InitializeComponent()
        {
            this.lblStatus = new Label();
            this.SuspendLayout();
            this.lblStatus.BackColor = Color.Transparent;
            this.lblStatus.Dock = DockStyle.Bottom;
            this.lblStatus.Height = 24;
            this.lblStatus.TextAlign = ContentAlignment.MiddleLeft;
            this.ClientSize = new Size(480, 300);
            this.Controls.Add(this.lblStatus);
            this.FormBorderStyle = FormBorderStyle.None;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.TopMost = true;
            this.ResumeLayout(false);
        }

        public void ShowSplashScreen()
        {
            if (Parent != null)
            {
                if (Parent.imgSplash != null)
                {
                    this.BackgroundImage = Parent.imgSplash;
                    this.ClientSize = Parent.imgSplash.Size;
                }
                lblStatus.ForeColor = Parent.StatusColor;
            }
            Application.Run(this);
        }

        public void CloseSplashScreen()
        {
            if (this.IsHandleCreated) this.Invoke(new MethodInvoker(this.Close));
        }

        public void UdpateStatusText(string Text)
        {
            if (this.IsHandleCreated) this.Invoke(new MethodInvoker(() => lblStatus.Text = Text));
        }

        public void UdpateStatusTextWithStatus(string Text, TypeOfMessage tom)
        {
            Color color = tom == TypeOfMessage.Error ? Color.Red : tom == TypeOfMessage.Warning ? Color.DarkOrange : Parent != null ? Parent.StatusColor : Color.Black;
            if (this.IsHandleCreated) this.Invoke(new MethodInvoker(() => { lblStatus.ForeColor = color; lblStatus.Text = Text; }));
        }
    }
}
