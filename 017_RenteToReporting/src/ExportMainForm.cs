using System;
using System.IO;
using System.Windows.Forms;
using CrystalDecisions.ReportAppServer.Controllers;

namespace RenteTo.Reporting
{
    /// <summary>
    /// Export dialog: the user picks a format and a file, sets the format's options in its own
    /// dialog (owned by this form), and the report is written there.
    /// </summary>
    internal class ExportMainForm : Form
    {
        private readonly ComboBox formatComboBox = new ComboBox();
        private readonly TextBox fileNameTextBox = new TextBox();
        private readonly Button browseButton = new Button();
        private readonly Button okButton = new Button();
        private readonly Button cancelButton = new Button();

        private static readonly string[] FormatNames = { "Microsoft Excel (97-2003)", "Microsoft Excel (97-2003) Data-Only", "Text", "Separated Values (CSV)" };
        private static readonly string[] FormatExtensions = { "xls", "xls", "txt", "csv" };

        public ExportMainForm()
        {
            Text = "Export";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ClientSize = new System.Drawing.Size(400, 110);
            var formatLabel = new Label { Text = "&Format:", AutoSize = true };
            formatLabel.SetBounds(12, 15, 60, 13);
            formatComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            formatComboBox.Items.AddRange(FormatNames);
            formatComboBox.SetBounds(80, 12, 308, 21);
            formatComboBox.SelectedIndexChanged += formatComboBox_SelectedIndexChanged;
            var fileLabel = new Label { Text = "F&ile:", AutoSize = true };
            fileLabel.SetBounds(12, 46, 60, 13);
            fileNameTextBox.SetBounds(80, 43, 276, 20);
            browseButton.Text = "...";
            browseButton.SetBounds(362, 42, 26, 22);
            browseButton.Click += browseButton_Click;
            okButton.Text = "&OK";
            okButton.SetBounds(232, 76, 75, 23);
            okButton.Click += okButton_Click;
            cancelButton.Text = "&Cancel";
            cancelButton.DialogResult = DialogResult.Cancel;
            cancelButton.SetBounds(313, 76, 75, 23);
            AcceptButton = okButton;
            CancelButton = cancelButton;
            Controls.AddRange(new Control[] { formatLabel, formatComboBox, fileLabel, fileNameTextBox, browseButton, okButton, cancelButton });
            Load += (s, e) => formatComboBox.SelectedIndex = 3;
        }

        public Report Report { get; set; }

        /// <summary>Set when opened from the viewer, whose report has its parameters already.</summary>
        public bool FromPreview { get; set; }

        private void formatComboBox_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (fileNameTextBox.Text.Length > 0)
            {
                fileNameTextBox.Text = Path.ChangeExtension(fileNameTextBox.Text, FormatExtensions[formatComboBox.SelectedIndex]);
            }
        }

        private void browseButton_Click(object sender, EventArgs e)
        {
            using (SaveFileDialog dialog = new SaveFileDialog())
            {
                string extension = FormatExtensions[formatComboBox.SelectedIndex];
                dialog.Filter = string.Format("{0} (*.{1})|*.{1}|All Files (*.*)|*.*", FormatNames[formatComboBox.SelectedIndex], extension);
                dialog.DefaultExt = extension;
                dialog.FileName = fileNameTextBox.Text;
                if (dialog.ShowDialog(this) == DialogResult.OK)
                {
                    fileNameTextBox.Text = dialog.FileName;
                }
            }
        }

        /// <summary>The options dialog of the chosen format, or null when the user cancels it.</summary>
        private object GetFormatOptions(out CrReportExportFormatEnum format)
        {
            switch (formatComboBox.SelectedIndex)
            {
                case 0:
                    format = CrReportExportFormatEnum.crReportExportFormatRecordToMSExcel;
                    using (var form = new ExportExcelOptionsForm())
                        return form.ShowDialog(this) == DialogResult.OK ? form.FormatOptions : null;
                case 1:
                    format = CrReportExportFormatEnum.crReportExportFormatRecordToMSExcel;
                    using (var form = new ExportDataOnlyExcelOptionsForm())
                        return form.ShowDialog(this) == DialogResult.OK ? form.FormatOptions : null;
                case 2:
                    format = CrReportExportFormatEnum.crReportExportFormatText;
                    using (var form = new ExportTextOptionsForm())
                        return form.ShowDialog(this) == DialogResult.OK ? form.FormatOptions : null;
                default:
                    format = CrReportExportFormatEnum.crReportExportFormatCharacterSeparatedValues;
                    using (var form = new ExportCSVOptionsForm())
                        return form.ShowDialog(this) == DialogResult.OK ? form.FormatOptions : null;
            }
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            string fileName = fileNameTextBox.Text.Trim();
            if (fileName.Length == 0)
            {
                MessageBox.Show(this, "Please enter the name of the file to export to.", "Export");
                return;
            }
            CrReportExportFormatEnum format;
            object formatOptions = GetFormatOptions(out format);
            if (formatOptions == null)
            {
                return;
            }
            if (!FromPreview && !Report.GetParameters())
            {
                return;
            }
            try
            {
                int result = Report.PerformActionWithStatusBox(String.Format("Exporting {0}...", Report.ReportClientDocument.DisplayName), delegate()
                {
                    File.WriteAllBytes(fileName, Report.ReportClientDocument.PrintOutputController.Export(format, formatOptions));
                });
                if (result != 0)
                {
                    DialogResult = DialogResult.OK;
                }
            }
            catch (Exception exception)
            {
                MessageBox.Show(this, exception.GetBaseException().Message, "Export Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }
    }
}
