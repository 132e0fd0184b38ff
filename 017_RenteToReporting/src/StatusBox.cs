using System;
using System.Threading;
using System.Windows.Forms;

namespace RenteTo.Reporting
{
    /// <summary>
    /// Small window that shows what the report is doing while the work runs on another thread.
    /// With an ActionThread set, Cancel aborts that thread and marks the run as cancelled.
    /// </summary>
    internal class StatusBox : Form
    {
        private readonly Label _statusLabel = new Label();
        private readonly ProgressBar _progressBar = new ProgressBar();
        private readonly Button _cancelButton = new Button();
        private bool _closeRequested;

        public StatusBox()
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterScreen;
            ClientSize = new System.Drawing.Size(360, 100);
            _statusLabel.SetBounds(12, 12, 336, 20);
            _progressBar.SetBounds(12, 38, 336, 18);
            _progressBar.Style = ProgressBarStyle.Marquee;
            _cancelButton.SetBounds(273, 66, 75, 23);
            _cancelButton.Text = "&Cancel";
            _cancelButton.Click += cancelButton_Click;
            Controls.AddRange(new Control[] { _statusLabel, _progressBar, _cancelButton });
            // The handle is made now, so the worker can close the box even before it is shown.
            CreateHandle();
        }

        public Thread ActionThread { get; set; }

        public bool ThreadCanceled { get; set; }

        public string StatusText
        {
            get { return _statusLabel.Text; }
            set { _statusLabel.Text = value; }
        }

        public ProgressBar ProgressBar
        {
            get { return _progressBar; }
        }

        /// <summary>Closes the box once the work is done (at once, or as soon as it is shown).</summary>
        public void CloseStatus()
        {
            _closeRequested = true;
            if (Visible)
            {
                Close();
            }
        }

        protected override void OnShown(EventArgs e)
        {
            base.OnShown(e);
            _cancelButton.Visible = ActionThread != null;
            if (_closeRequested)
            {
                Close();
            }
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            _closeRequested = false;
            base.OnFormClosed(e);
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            if (ActionThread != null)
            {
                ThreadCanceled = true;
                ActionThread.Abort();
            }
        }
    }
}
