/*
 * Builds a small progress dialog whose Cancel button signals a CancellationTokenSource and whose
 * bar is either a marquee or a stepped count. Setup runs only in an interactive session, where a
 * one-shot timer waits one second before showing the form over the window ExternalWindow picks and
 * centering it.
 */
#pragma warning disable CA1416 // This call site is reachable on all platforms. 'Timer.Stop()' is unsupported on: 'ios', 'maccatalyst', 'tvos'
#pragma warning disable IDE0290 // Use primary constructor

using System;
using System.Threading;
using System.Windows.Forms;

namespace Sage.TaskSchedule
{
    public partial class ProgressForm : Form
    {
        /// <summary>
        /// Used as a one-shot delay: the Tick handler stops it before showing the form, so the form
        /// is shown only once.
        /// </summary>
        private readonly System.Windows.Forms.Timer _timer = new();

        public ProgressForm(string title)
        {
            InitializeComponent();

            // If possible, initialize the form. Calls will fail when the service starts up.
            if (Environment.UserInteractive)
            {
                // With no token source the Cancel button stays disabled, and -1 keeps the marquee
                // style.
                InitializeForm(null, -1);
                if (!string.IsNullOrWhiteSpace(title))
                {
                    Text = title;
                }
            }
        }

        public ProgressForm(string title, CancellationTokenSource cancel, int count = -1)
        {
            InitializeComponent();

            // If possible, initialize the form. Calls will fail when the service starts up.
            if (Environment.UserInteractive)
            {
                InitializeForm(cancel, count);
                if (!string.IsNullOrWhiteSpace(title))
                {
                    Text = title;
                }
            }
        }

        /// <summary>
        /// Only a continuous bar has a range to step through, so a marquee bar ignores the call.
        /// </summary>
        private void IncrementStep()
        {
            if (pbProgress.Style == ProgressBarStyle.Continuous)
            {
                pbProgress.PerformStep();
            }
        }

        private void InitializeForm(CancellationTokenSource cancel, int count)
        {
            ExternalWindow owner = new();

            // With a count of 3 the bar runs from 0 to 3 and advances one step per IncrementStep
            // call.
            if (count >= 0)
            {
                pbProgress.Minimum = 0;
                pbProgress.Maximum = count;
                pbProgress.Step = 1;
                pbProgress.Style = ProgressBarStyle.Continuous;
            }

            btnCancel.Enabled = cancel != null;
            btnCancel.Click += (sender, args) =>
            {
                cancel?.Cancel();
                btnCancel.Enabled = false;
            };

            _timer.Tick += (sender, args) =>
            {
                _timer.Stop();
                // The form may have been closed before the delay ran out, and showing a disposed
                // form would fail.
                if (IsDisposed)
                {
                    return;
                }

                Show(owner);
                CenterToScreen();
            };

            _timer.Interval = 1000;
            _timer.Enabled = true;
            _timer.Start();
        }

        private delegate void SafeCallStep();
    }
}
