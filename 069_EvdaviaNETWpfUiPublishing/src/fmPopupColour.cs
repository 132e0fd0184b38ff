/*
 * Borderless, topmost WinForms dialog that hosts a WPF ColorPicker in an ElementHost. Picking a
 * colour stores its string and closes with OK. The picker's close button closes with Cancel and
 * leaves SelectedColorString null, so callers check DialogResult before reading it.
 */
namespace Evdavia.NET.WpfUi.Publishing
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Windows.Forms;
    using System.Windows;
    using System.Windows.Controls;
    using System.Windows.Media;

    public class fmPopupColour : System.Windows.Forms.Form
    {
        public string SelectedColorString { get; set; }

        public fmPopupColour()
        {
            InitializeComponent();
            // Handlers are attached after InitializeComponent, which is where colorPicker1 is
            // created.
            this.colorPicker1.ColorClicked += new EventHandler(colorPicker1_ColorClicked);
            this.colorPicker1.CloseClicked += new EventHandler(colorPicker1_CloseClicked);

            SelectedColorString = null;

            // Replaces the fixed "Color Picker" title set in InitializeComponent with the
            // localized text.
            this.Text = LangResource.GetResValue("PUBLISHUI_COLORPICKER_TITLE", "Color Picker");
        }

        void colorPicker1_CloseClicked(object sender, EventArgs e)
        {
            this.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.Close();
        }

        void colorPicker1_ColorClicked(object sender, EventArgs e)
        {
            // The picker passes the colour string itself as sender; any other sender type makes
            // this cast throw.
            string strColorString = (string)sender;

            SelectedColorString = strColorString;
            this.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.Close();

        }


        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.Integration.ElementHost elementHost2;
        private ColorPicker colorPicker1;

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
        /// The host is docked to fill the 210 by 200 client area, so the picker covers the whole
        /// form.
        /// </summary>
        private void InitializeComponent()
        {
            this.elementHost2 = new System.Windows.Forms.Integration.ElementHost();
            this.colorPicker1 = new ColorPicker();
          
            this.SuspendLayout();
            //
            // elementHost2
            // 
            this.elementHost2.Dock = System.Windows.Forms.DockStyle.Fill;
            this.elementHost2.Location = new System.Drawing.Point(0, 0);
            this.elementHost2.Name = "elementHost2";
            this.elementHost2.Size = new System.Drawing.Size(210,200);
            this.elementHost2.TabIndex = 1;
            this.elementHost2.Text = "elementHost2";
            this.elementHost2.Child = colorPicker1;


            //
            // fmPopupColour
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(210, 200);
            this.ControlBox = false;
            this.Controls.Add(this.elementHost2);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "fmPopupColour";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Color Picker";
            this.TopMost = true;
            this.ResumeLayout(false);
        }
        #endregion

    }
}
