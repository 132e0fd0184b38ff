/*
 * Shows a fixed-size dialog that edits a text-export options object for Crystal Reports. The
 * constructor creates a fresh options instance, adds integer-only keyboard filtering to both boxes
 * and limits the characters-per-inch box to two characters. The Load handler copies the current
 * option values into the boxes. OK parses and writes each value into FormatOptions, then checks
 * its range, and closes with DialogResult.OK only when both pass; Cancel closes with
 * DialogResult.Cancel.
 */
using CrystalDecisions.ReportAppServer.ReportDefModel;

using System;
using System.Drawing;
using System.Windows.Forms;

namespace RenteTo.Reporting
{
    /// <summary>
    /// Summary description for ExportTextOptionsForm.
    /// </summary>
    internal class ExportTextOptionsForm : System.Windows.Forms.Form
    {
        private System.ComponentModel.IContainer components;

        public ExportTextOptionsForm()
        {
            // Created before InitializeComponent so Load always has an object to read; a caller
            // that assigns FormatOptions before showing the form sees its own values in the boxes.
            this.FormatOptions = new TextExportFormatOptionsClass();

            // Required for Windows Form Designer support
            InitializeComponent();

            // Setup validation for keyboard input
            ExportFormCommon.EnforceInteger(this.charactersPerInchTextBox);
            ExportFormCommon.EnforceInteger(this.linesPerPageTextBox);

            // Two characters allow at most 99, which still covers the recommended 8 to 16.
            this.charactersPerInchTextBox.MaxLength = 2;
        }

        private System.Windows.Forms.TextBox charactersPerInchTextBox;
        private System.Windows.Forms.TextBox linesPerPageTextBox;
        private System.Windows.Forms.Label charsPerInchLabel;
        private System.Windows.Forms.Label recommendedLabel;
        private System.Windows.Forms.Label linesPerPageLabel;
        private System.Windows.Forms.Label zeroLabel;
        private System.Windows.Forms.Button okButton;
        private System.Windows.Forms.Button cancelButton;

        public TextExportFormatOptions FormatOptions            /* Represents the export format settings for this form */
        {
            get;
            set;
        }

        /// <summary>
        /// The options are reached through ISCRTextExportFormatOptions, as in the OK handler.
        /// </summary>
        private void ExportTextOptionsForm_Load(object sender, System.EventArgs e)
        {
            // Initialize controls to current format option settings
            this.charactersPerInchTextBox.Text =
                ((ISCRTextExportFormatOptions)this.FormatOptions).CharactersPerInch.ToString();

            this.linesPerPageTextBox.Text =
                ((ISCRTextExportFormatOptions)this.FormatOptions).LinesPerPage.ToString();
        }

        private void okButton_Click(object sender, System.EventArgs e)
        {
            // Validate (Check for Blank Fields and invalid inputs before accepting them)

            try       //CharactersPerInch
            {
                ((ISCRTextExportFormatOptions)this.FormatOptions).CharactersPerInch =
                    Int32.Parse(this.charactersPerInchTextBox.Text);
                // The parsed value is stored before this check, so an entry such as 0 stays in
                // FormatOptions even though the dialog reports an error; blank, non-numeric or
                // overflowing text makes Int32.Parse throw and lands in the same catch.
                if (((ISCRTextExportFormatOptions)this.FormatOptions).CharactersPerInch < 1)
                    throw new Exception();
            }
            catch
            {
                MessageBox.Show("Please enter a valid value for the characters per inch." +
                    "\nValid values may be greater than or equal to 1.",
                    "Error");
                // Returning keeps the dialog open and leaves lines per page unparsed.
                return;
            }

            try       //LinesPerPage
            {
                ((ISCRTextExportFormatOptions)this.FormatOptions).LinesPerPage =
                     Int32.Parse(this.linesPerPageTextBox.Text);
                // Unlike characters per inch, 0 is accepted here and, as the label says, turns
                // pagination off; -1 is rejected.
                if (((ISCRTextExportFormatOptions)this.FormatOptions).LinesPerPage < 0)
                    throw new Exception();
            }
            catch
            {
                MessageBox.Show("Please enter a valid value for the number of lines per page." +
                    "\nValid values may be greater than or equal to 0.",
                    "Error");
                return;
            }

            // Close the dialog indicating success
            this.DialogResult = DialogResult.OK;
            this.Close();
        }

        private void cancelButton_Click(object sender, System.EventArgs e)
        {
            // Close the dialog indicating cancel
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Only the designer container is released, and only on an explicit Dispose.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Tab order puts OK and Cancel before the two text boxes.
        /// </summary>
        private void InitializeComponent()
        {
            this.charactersPerInchTextBox = new System.Windows.Forms.TextBox();
            this.linesPerPageTextBox = new System.Windows.Forms.TextBox();
            this.charsPerInchLabel = new System.Windows.Forms.Label();
            this.recommendedLabel = new System.Windows.Forms.Label();
            this.linesPerPageLabel = new System.Windows.Forms.Label();
            this.zeroLabel = new System.Windows.Forms.Label();
            this.okButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            //
            // charactersPerInchTextBox
            //
            this.charactersPerInchTextBox.Location = new System.Drawing.Point(159, 12);
            this.charactersPerInchTextBox.Name = "charactersPerInchTextBox";
            this.charactersPerInchTextBox.Size = new System.Drawing.Size(50, 20);
            this.charactersPerInchTextBox.TabIndex = 2;
            //
            // linesPerPageTextBox
            //
            this.linesPerPageTextBox.Location = new System.Drawing.Point(159, 69);
            this.linesPerPageTextBox.Name = "linesPerPageTextBox";
            this.linesPerPageTextBox.Size = new System.Drawing.Size(50, 20);
            this.linesPerPageTextBox.TabIndex = 3;
            //
            // charsPerInchLabel
            //
            this.charsPerInchLabel.AutoSize = true;
            this.charsPerInchLabel.Location = new System.Drawing.Point(12, 15);
            this.charsPerInchLabel.Name = "charsPerInchLabel";
            this.charsPerInchLabel.Size = new System.Drawing.Size(102, 13);
            this.charsPerInchLabel.TabIndex = 2;
            this.charsPerInchLabel.Text = "Characters per inch:";
            //
            // recommendedLabel
            //
            this.recommendedLabel.AutoSize = true;
            this.recommendedLabel.Location = new System.Drawing.Point(12, 35);
            this.recommendedLabel.Name = "recommendedLabel";
            this.recommendedLabel.Size = new System.Drawing.Size(203, 13);
            this.recommendedLabel.TabIndex = 3;
            this.recommendedLabel.Text = "(Recommended value between 8 and 16)";
            //
            // linesPerPageLabel
            //
            this.linesPerPageLabel.AutoSize = true;
            this.linesPerPageLabel.Location = new System.Drawing.Point(12, 72);
            this.linesPerPageLabel.Name = "linesPerPageLabel";
            this.linesPerPageLabel.Size = new System.Drawing.Size(128, 13);
            this.linesPerPageLabel.TabIndex = 4;
            this.linesPerPageLabel.Text = "Number of lines per page:";
            //
            // zeroLabel
            //
            this.zeroLabel.Location = new System.Drawing.Point(12, 92);
            this.zeroLabel.Name = "zeroLabel";
            this.zeroLabel.Size = new System.Drawing.Size(280, 23);
            this.zeroLabel.TabIndex = 5;
            this.zeroLabel.Text = "(0: Do not paginate)";
            //
            // okButton
            //
            this.okButton.Location = new System.Drawing.Point(235, 12);
            this.okButton.Name = "okButton";
            this.okButton.Size = new System.Drawing.Size(75, 23);
            this.okButton.TabIndex = 0;
            this.okButton.Text = "&OK";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new System.EventHandler(this.okButton_Click);
            //
            // cancelButton
            //
            this.cancelButton.Location = new System.Drawing.Point(235, 41);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "&Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
            //
            // ExportTextOptionsForm
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(323, 120);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.okButton);
            this.Controls.Add(this.zeroLabel);
            this.Controls.Add(this.linesPerPageLabel);
            this.Controls.Add(this.recommendedLabel);
            this.Controls.Add(this.charsPerInchLabel);
            this.Controls.Add(this.linesPerPageTextBox);
            this.Controls.Add(this.charactersPerInchTextBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ExportTextOptionsForm";
            this.Text = "Export to Text";
            this.Load += new System.EventHandler(this.ExportTextOptionsForm_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
    }
}
