/*
 * Shows a progress window that callers drive step by step. The constructor stores the header,
 * description and icon choice, and the Load handler later copies them into the caption, the
 * description label and one of two picture boxes. Most update methods call Application.DoEvents,
 * so the window can repaint and take clicks while the caller keeps the UI thread busy. The cancel
 * button only sets Cancelled, and callers must read that flag themselves.
 */
using System;
using System.Windows.Forms;
using System.Threading;

namespace Evdavia.UNISQL.GUI
{
    public partial class fmProgress : System.Windows.Forms.Form
    {

        #region Local Properties
        string Header { get; set; }
        string Description { get; set; }
        bool SmallIcon { get; set; }

        /// <summary>
        /// Gets or sets a value indicating whether [cancelled].
        /// </summary>
        /// <value><c>true</c> if [cancelled]; otherwise, <c>false</c>.</value>
        public bool Cancelled { get; set; }
        #endregion

        /// <summary>
        /// Initializes a new instance of the <see cref="fmProgress"/> class.
        /// </summary>
        /// <param name="Header">The main header.</param>
        /// <param name="Description">The description.</param>
        /// <param name="SmallIcon">if set to <c>true</c> [small icon].</param>
        public fmProgress(string Header, string Description, bool SmallIcon)
        {
            InitializeComponent();

            this.Header = Header;
            this.Description = Description;
            this.SmallIcon = SmallIcon;

            Application.DoEvents();

            // The stored values reach the controls only when Load fires, the first time the form
            // is shown.
            this.Load += new System.EventHandler(this.fmProgress_Load);

            // The bar stays hidden until ShowProgress is first called.
            lblProgressBackground.Visible = false;
            lblProgress.Visible = false;
        }

        private void fmProgress_Load(object sender, System.EventArgs e)
        {
            this.Text = Header;
            lblDescription.Text = Description;

            pBoxLarge.Visible = false;
            pBoxMedium.Visible = false;

            if (SmallIcon)
            {
                pBoxMedium.Visible = true;
            }
            else
            {
                pBoxLarge.Visible = true;
            }
        }

        /// <summary>
        /// Updates the description.
        /// </summary>
        /// <param name="NewDescription">The description.</param>
        public void UpdateDescription(string NewDescription)
        {
            lblDescription.Text = NewDescription;
            Application.DoEvents();
        }

        /// <summary>
        /// Shows the progress.
        /// </summary>
        /// <param name="percent">The percent.</param>
        public void ShowProgress(int percent)
        {
            // Clamps the value to 0–100, so 150 draws a full bar and -5 draws an empty one.
            int setpercent = percent;
            if (setpercent < 0) { setpercent = 0; }
            if (setpercent > 100) { setpercent = 100; }

            lblProgress.Visible = true;
            lblProgressBackground.Visible = true;
            // The fill label overlaps the white background label, so it is brought to the front to
            // stay visible.
            lblProgress.BringToFront();
            // Float division keeps the fraction, where integer 50/100 would give 0. With the
            // designed background width of 422, 50 percent gives a width of 211.
            lblProgress.Width = (int)((lblProgressBackground.Width) * ((float)setpercent / (float)100));
            Application.DoEvents();
        }

        public void HideProgress()
        {
            // Unlike the other update methods, this does not pump messages, so the change appears
            // at the next repaint.
            lblProgress.Visible = false;
            lblProgressBackground.Visible = false;
        }

        /// <summary>
        /// Shows the cancel button.
        /// </summary>
        public void ShowCancel()
        {
            cmdCancel.Visible = true;
            Application.DoEvents();
        }

        public void HideCancel()
        {
            cmdCancel.Visible = false;
            Application.DoEvents();
        }




        #region Animation

        /// <summary>
        /// Repaints the form.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void timer1_Tick(object sender, EventArgs e)
        {
            // Runs every 5 ms, as set in InitializeComponent, and forces a repaint before pumping
            // pending messages.
            this.Invalidate();
            Application.DoEvents();
        }
        #endregion

        private void cmdCancel_Click(object sender, EventArgs e)
        {
            // Nothing in this form resets the flag, so once set it stays true.
            Cancelled = true;
        }

        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(fmProgress));
            lblDescription = new System.Windows.Forms.Label();
            pBoxLarge = new System.Windows.Forms.PictureBox();
            pBoxMedium = new System.Windows.Forms.PictureBox();
            timer1 = new System.Windows.Forms.Timer(components);
            lblProgressBackground = new System.Windows.Forms.Label();
            lblProgress = new System.Windows.Forms.Label();
            cmdCancel = new System.Windows.Forms.Button();
            ((System.ComponentModel.ISupportInitialize)pBoxLarge).BeginInit();
            ((System.ComponentModel.ISupportInitialize)pBoxMedium).BeginInit();
            SuspendLayout();
            // 
            // lblDescription
            // 
            lblDescription.Location = new System.Drawing.Point(92, 20);
            lblDescription.Name = "lblDescription";
            lblDescription.Size = new System.Drawing.Size(352, 30);
            lblDescription.TabIndex = 1;
            // 
            // pBoxLarge
            // 
            pBoxLarge.Image = (System.Drawing.Image)resources.GetObject("pBoxLarge.Image");
            pBoxLarge.Location = new System.Drawing.Point(12, 9);
            pBoxLarge.Name = "pBoxLarge";
            pBoxLarge.Size = new System.Drawing.Size(64, 64);
            pBoxLarge.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            pBoxLarge.TabIndex = 2;
            pBoxLarge.TabStop = false;
            // 
            // pBoxMedium
            // 
            pBoxMedium.Image = (System.Drawing.Image)resources.GetObject("pBoxMedium.Image");
            pBoxMedium.Location = new System.Drawing.Point(20, 17);
            pBoxMedium.Name = "pBoxMedium";
            pBoxMedium.Size = new System.Drawing.Size(48, 48);
            pBoxMedium.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize;
            pBoxMedium.TabIndex = 3;
            pBoxMedium.TabStop = false;
            pBoxMedium.Visible = false;
            // 
            // timer1
            // 
            timer1.Enabled = true;
            timer1.Interval = 5;
            timer1.Tick += new System.EventHandler(timer1_Tick);
            // 
            // lblProgressBackground
            // 
            lblProgressBackground.BackColor = System.Drawing.Color.White;
            lblProgressBackground.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            lblProgressBackground.Location = new System.Drawing.Point(94, 50);
            lblProgressBackground.Name = "lblProgressBackground";
            lblProgressBackground.Size = new System.Drawing.Size(422, 15);
            lblProgressBackground.TabIndex = 4;
            lblProgressBackground.Text = "                                                                                          ";
            // 
            // lblProgress
            // 
            lblProgress.BackColor = System.Drawing.Color.RoyalBlue;
            lblProgress.Location = new System.Drawing.Point(93, 50);
            lblProgress.Name = "lblProgress";
            lblProgress.Size = new System.Drawing.Size(0, 15);
            lblProgress.TabIndex = 5;
            lblProgress.Text = "                                                                                          ";
            // 
            // cmdCancel
            // 
            cmdCancel.Location = new System.Drawing.Point(450, 19);
            cmdCancel.Name = "cmdCancel";
            cmdCancel.Size = new System.Drawing.Size(66, 23);
            cmdCancel.TabIndex = 6;
            cmdCancel.Text = "Cancel";
            cmdCancel.UseVisualStyleBackColor = true;
            cmdCancel.Visible = false;
            cmdCancel.Click += new System.EventHandler(cmdCancel_Click);
            // 
            // fmProgress
            // 
            AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            ClientSize = new System.Drawing.Size(521, 79);
            ControlBox = false;
            Controls.Add(cmdCancel);
            Controls.Add(lblProgress);
            Controls.Add(lblProgressBackground);
            Controls.Add(pBoxMedium);
            Controls.Add(pBoxLarge);
            Controls.Add(lblDescription);
            FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow;
            Name = "fmProgress";
            StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            ((System.ComponentModel.ISupportInitialize)pBoxLarge).EndInit();
            ((System.ComponentModel.ISupportInitialize)pBoxMedium).EndInit();
            ResumeLayout(false);
            PerformLayout();

        }



    }
}
