#pragma warning disable CA1416 // This call site is reachable on all platforms. 'NoAlign' is unsupported on: 'ios', 'maccatalyst', 'tvos'
#pragma warning disable IDE1006 // Naming Styles
#pragma warning disable IDE0028 // Collection initialization can be simplified
#pragma warning disable IDE0053 // Use expression body for lambda expression
#pragma warning disable IDE0290 // Use primary constructor

using System.Drawing;
using System.Windows.Forms;

namespace Sage.TaskSchedule
{
    partial class ProgressForm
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
            btnCancel = new Button();
            pbProgress = new ProgressBar();
            SuspendLayout();
            // 
            // btnCancel
            // 
            btnCancel.Location = new Point(345, 50);
            btnCancel.Name = "btnCancel";
            btnCancel.Size = new Size(75, 25);
            btnCancel.TabIndex = 2;
            btnCancel.Text = "&Cancel";
            btnCancel.UseVisualStyleBackColor = true;
            // 
            // pbProgress
            // 
            pbProgress.Location = new Point(12, 12);
            pbProgress.Name = "pbProgress";
            pbProgress.Size = new Size(408, 19);
            pbProgress.Style = ProgressBarStyle.Marquee;
            pbProgress.TabIndex = 3;
            // 
            // ProgressForm
            // 
            AutoScaleDimensions = new SizeF(6F, 13F);
            AutoScaleMode = AutoScaleMode.Font;
            ClientSize = new Size(434, 89);
            Controls.Add(pbProgress);
            Controls.Add(btnCancel);
            Name = "UpdaterForm";
            Text = "Running Workstation Updates...";
            ResumeLayout(false);
        }

        #endregion

        private Button btnCancel;
        private ProgressBar pbProgress;
    }
}
