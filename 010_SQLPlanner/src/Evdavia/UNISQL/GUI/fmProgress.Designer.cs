namespace Evdavia.UNISQL.GUI
{
    public partial class fmProgress : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label lblDescription;
        private System.Windows.Forms.PictureBox pBoxLarge;
        private System.Windows.Forms.PictureBox pBoxMedium;
        private System.Windows.Forms.Timer timer1;
        private System.Windows.Forms.Label lblProgressBackground;
        private System.Windows.Forms.Label lblProgress;
        private System.Windows.Forms.Button cmdCancel;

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
    }
}
