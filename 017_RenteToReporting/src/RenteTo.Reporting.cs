/*
 * Shows a dialog in which the user edits the options for a character-separated-values export. The
 * caller can set FormatOptions before showing the form, and on load the controls are filled from
 * it. The delimiter is written back through a data binding, while the OK handler writes the
 * separator, mode and section choices. The chosen mode decides whether the two section panels are
 * enabled and whether their settings are stored at all. Cancel closes with DialogResult.Cancel and
 * leaves the separator, mode and section options untouched.
 */
using System;
using System.Windows.Forms;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace RenteTo.Reporting
{
    internal class ExportCSVOptionsForm : Form
    {
        #region Private Classes
        /// <summary>
        /// Pairs the label shown in the combo box with the export mode it stands for. The combo box
        /// reads the two properties by name, so renaming Text or ExportMode breaks its display and
        /// value binding.
        /// </summary>
        private class ModeSelection
        {
            private ModeSelection(string text, CrCSVExportModeEnum exportMode)
            {
                Text = text;
                ExportMode = exportMode;
            }

            public string Text { get; private set; }
            public CrCSVExportModeEnum ExportMode { get; private set; }

            public static ModeSelection[] GetSelections()
            {
                return new ModeSelection[]
                           {
                               new ModeSelection("Standard",CrCSVExportModeEnum.crCSVExportModeStandard),
                               new ModeSelection("Legacy",CrCSVExportModeEnum.crCSVExportModeLegacy)
                           };
            }
        }
        #endregion Private Classes

        #region Private Fields
        private System.ComponentModel.IContainer components = null;
        private Button okButton;
        private Button cancelButton;
        private GroupBox characterOptionsGroupBox;
        private CheckBox tabCheckBox;
        private TextBox separatorTextBox;
        private TextBox delimiterTextBox;
        private Label separatorLabel;
        private Label delimiterLabel;
        private ComboBox modeComboBox;
        private Label modeLabel;
        private Label reportSectionLabel;
        private RadioButton reportSectionsExport;
        private RadioButton reportSectionsNoExport;
        private CheckBox reportSectionsIsolate;
        private RadioButton groupSectionsExport;
        private RadioButton groupSectionsNoExport;
        private CheckBox groupSectionsIsolate;
        private Label groupSectionLabel;
        private Panel reportSectionsPanel;
        private Panel groupSectionsPanel;
        #endregion Private Fields

        #region Construction
        public ExportCSVOptionsForm()
        {
            // A fresh options object gives the form a non-null FormatOptions even if the caller
            // never assigns one.
            FormatOptions = new CharacterSeparatedValuesExportFormatOptionsClass();
            InitializeComponent();
        }
        #endregion Construction

        #region Public Properties
        public CharacterSeparatedValuesExportFormatOptions FormatOptions { get; set; }
        #endregion Public Properties

        #region Private Methods
        private void ExportCSVOptionsForm_Load(object sender, EventArgs e)
        {
            // The delimiter is bound two-way, so edits flow into FormatOptions without the OK
            // handler. The separator is only copied here and is written back in okButton_Click.
            delimiterTextBox.DataBindings.Add("Text", FormatOptions, "Delimiter");
            separatorTextBox.Text = FormatOptions.Separator;
            modeComboBox.DisplayMember = "Text";
            modeComboBox.ValueMember = "ExportMode";
            modeComboBox.DataSource = ModeSelection.GetSelections();
            modeComboBox.SelectedValue = FormatOptions.ExportMode;

            // Both section groups always start on Export, whatever section options FormatOptions
            // held.
            reportSectionsExport.Checked = true;
			groupSectionsExport.Checked = true;


            // The handler is attached after SelectedValue is set, so the initial selection does
            // not run it and the panels keep their designer state until the user changes mode.
            modeComboBox.SelectedValueChanged += new EventHandler(modeComboBox_SelectedValueChanged);

        }

        /// <summary>
        /// Wired only to the "do not export" button, but the two radio buttons in a panel switch
        /// together, so it fires on every change. Isolating is cleared and disabled unless Export
        /// is selected.
        /// </summary>
        private void reportSectionNoExport_CheckedChanged(object sender, EventArgs e)
        {
            if (reportSectionsNoExport.Checked)
            {
                reportSectionsIsolate.Checked = false;
            }
            reportSectionsIsolate.Enabled = reportSectionsExport.Checked;
        }

        private void groupSectionNoExport_CheckedChanged(object sender, EventArgs e)
        {
            if (groupSectionsNoExport.Checked)
            {
                groupSectionsIsolate.Checked = false;
            }
            groupSectionsIsolate.Enabled = groupSectionsExport.Checked;
        }

        /// <summary>
        /// The text box is disabled while Tab is checked, because okButton_Click then stores a tab
        /// character instead of its text.
        /// </summary>
        private void tabCheckBox_CheckedChanged(object sender, EventArgs e)
        {
            separatorTextBox.Enabled = !tabCheckBox.Checked;
        }

        void modeComboBox_SelectedValueChanged(object sender, EventArgs e)
        {
            // only enable section options for Standard mode
            bool enable = ((CrCSVExportModeEnum)modeComboBox.SelectedValue == CrCSVExportModeEnum.crCSVExportModeStandard);
            reportSectionsPanel.Enabled = enable;
            groupSectionsPanel.Enabled = enable;
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            if (tabCheckBox.Checked)
            {
                FormatOptions.Separator = "\t";
            }
            else
            {
                FormatOptions.Separator = separatorTextBox.Text;
            }

            FormatOptions.ExportMode = (CrCSVExportModeEnum)modeComboBox.SelectedValue;

            // In Legacy mode the section options keep whatever values FormatOptions already had.
            if (FormatOptions.ExportMode != CrCSVExportModeEnum.crCSVExportModeLegacy)
            {
                // Isolate takes precedence. The handlers above keep it checked only while Export
                // is selected, so the three branches correspond to Isolate, Export and Do not
                // export.
                if (reportSectionsIsolate.Checked)
                {
                    FormatOptions.ReportSectionsOption = CrCSVExportSectionsOptionEnum.crCSVExportSectionsOptionExportIsolated;
                }
                else if (reportSectionsExport.Checked)
                {
                    FormatOptions.ReportSectionsOption = CrCSVExportSectionsOptionEnum.crCSVExportSectionsOptionExport;
                }
                else
                {
                    FormatOptions.ReportSectionsOption = CrCSVExportSectionsOptionEnum.crCSVExportSectionsOptionDoNotExport;
                }

                if (groupSectionsIsolate.Checked)
                {
                    FormatOptions.GroupSectionsOption = CrCSVExportSectionsOptionEnum.crCSVExportSectionsOptionExportIsolated;
                }
                else if (groupSectionsExport.Checked)
                {
                    FormatOptions.GroupSectionsOption = CrCSVExportSectionsOptionEnum.crCSVExportSectionsOptionExport;
                }
                else
                {
                    FormatOptions.GroupSectionsOption = CrCSVExportSectionsOptionEnum.crCSVExportSectionsOptionDoNotExport;
                }
            }
            DialogResult = DialogResult.OK;
            Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
        #endregion Private Methods

        #region Windows Form Designer generated code
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Each pair of radio buttons sits in its own panel, which makes Export and Do not export
        /// exclusive within each section group and lets a whole group be enabled or disabled at
        /// once.
        /// </summary>
        private void InitializeComponent()
        {
            this.okButton = new Button();
            this.cancelButton = new Button();
            this.characterOptionsGroupBox = new GroupBox();
            this.tabCheckBox = new CheckBox();
            this.separatorTextBox = new TextBox();
            this.delimiterTextBox = new TextBox();
            this.separatorLabel = new Label();
            this.delimiterLabel = new Label();
            this.modeComboBox = new ComboBox();
            this.modeLabel = new Label();
            this.reportSectionLabel = new Label();
            this.reportSectionsExport = new RadioButton();
            this.reportSectionsNoExport = new RadioButton();
            this.reportSectionsIsolate = new CheckBox();
            this.groupSectionsExport = new RadioButton();
            this.groupSectionsNoExport = new RadioButton();
            this.groupSectionsIsolate = new CheckBox();
            this.groupSectionLabel = new Label();
            this.reportSectionsPanel = new Panel();
            this.groupSectionsPanel = new Panel();
            this.characterOptionsGroupBox.SuspendLayout();
            this.reportSectionsPanel.SuspendLayout();
            this.groupSectionsPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // okButton
            // 
            this.okButton.Location = new System.Drawing.Point(315, 18);
            this.okButton.Name = "okButton";
            this.okButton.Size = new System.Drawing.Size(75, 23);
            this.okButton.TabIndex = 0;
            this.okButton.Text = "&OK";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new EventHandler(this.okButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new System.Drawing.Point(315, 47);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "&Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            // 
            // characterOptionsGroupBox
            // 
            this.characterOptionsGroupBox.Controls.Add(this.tabCheckBox);
            this.characterOptionsGroupBox.Controls.Add(this.separatorTextBox);
            this.characterOptionsGroupBox.Controls.Add(this.delimiterTextBox);
            this.characterOptionsGroupBox.Controls.Add(this.separatorLabel);
            this.characterOptionsGroupBox.Controls.Add(this.delimiterLabel);
            this.characterOptionsGroupBox.Location = new System.Drawing.Point(12, 12);
            this.characterOptionsGroupBox.Name = "characterOptionsGroupBox";
            this.characterOptionsGroupBox.Size = new System.Drawing.Size(297, 82);
            this.characterOptionsGroupBox.TabIndex = 2;
            this.characterOptionsGroupBox.TabStop = false;
            this.characterOptionsGroupBox.Text = "Character options";
            // 
            // tabCheckBox
            // 
            this.tabCheckBox.AutoSize = true;
            this.tabCheckBox.Location = new System.Drawing.Point(161, 52);
            this.tabCheckBox.Name = "tabCheckBox";
            this.tabCheckBox.Size = new System.Drawing.Size(45, 17);
            this.tabCheckBox.TabIndex = 2;
            this.tabCheckBox.Text = "&Tab";
            this.tabCheckBox.UseVisualStyleBackColor = true;
            this.tabCheckBox.CheckedChanged += new EventHandler(this.tabCheckBox_CheckedChanged);
            // 
            // separatorTextBox
            // 
            this.separatorTextBox.Location = new System.Drawing.Point(85, 50);
            this.separatorTextBox.Name = "separatorTextBox";
            this.separatorTextBox.Size = new System.Drawing.Size(60, 20);
            this.separatorTextBox.TabIndex = 1;
            // 
            // delimiterTextBox
            // 
            this.delimiterTextBox.Location = new System.Drawing.Point(85, 19);
            this.delimiterTextBox.Name = "delimiterTextBox";
            this.delimiterTextBox.Size = new System.Drawing.Size(60, 20);
            this.delimiterTextBox.TabIndex = 0;
            // 
            // separatorLabel
            // 
            this.separatorLabel.AutoSize = true;
            this.separatorLabel.Location = new System.Drawing.Point(6, 53);
            this.separatorLabel.Name = "separatorLabel";
            this.separatorLabel.Size = new System.Drawing.Size(56, 13);
            this.separatorLabel.TabIndex = 1;
            this.separatorLabel.Text = "Separator:";
            // 
            // delimiterLabel
            // 
            this.delimiterLabel.AutoSize = true;
            this.delimiterLabel.Location = new System.Drawing.Point(6, 22);
            this.delimiterLabel.Name = "delimiterLabel";
            this.delimiterLabel.Size = new System.Drawing.Size(50, 13);
            this.delimiterLabel.TabIndex = 0;
            this.delimiterLabel.Text = "Delimiter:";
            // 
            // modeComboBox
            // 
            this.modeComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.modeComboBox.FormattingEnabled = true;
            this.modeComboBox.Location = new System.Drawing.Point(76, 100);
            this.modeComboBox.Name = "modeComboBox";
            this.modeComboBox.Size = new System.Drawing.Size(150, 21);
            this.modeComboBox.TabIndex = 3;
            // 
            // modeLabel
            // 
            this.modeLabel.AutoSize = true;
            this.modeLabel.Location = new System.Drawing.Point(18, 103);
            this.modeLabel.Name = "modeLabel";
            this.modeLabel.Size = new System.Drawing.Size(37, 13);
            this.modeLabel.TabIndex = 4;
            this.modeLabel.Text = "Mode:";
            // 
            // reportSectionLabel
            // 
            this.reportSectionLabel.AutoSize = true;
            this.reportSectionLabel.Location = new System.Drawing.Point(18, 129);
            this.reportSectionLabel.Name = "reportSectionLabel";
            this.reportSectionLabel.Size = new System.Drawing.Size(133, 13);
            this.reportSectionLabel.TabIndex = 4;
            this.reportSectionLabel.Text = "Report and Page sections:";
            // 
            // reportSectionsExport
            // 
            this.reportSectionsExport.AutoSize = true;
            this.reportSectionsExport.Location = new System.Drawing.Point(10, 5);
            this.reportSectionsExport.Name = "reportSectionsExport";
            this.reportSectionsExport.Size = new System.Drawing.Size(55, 17);
            this.reportSectionsExport.TabIndex = 0;
            this.reportSectionsExport.TabStop = true;
            this.reportSectionsExport.Text = "&Export";
            this.reportSectionsExport.UseVisualStyleBackColor = true;
            // 
            // reportSectionsNoExport
            // 
            this.reportSectionsNoExport.AutoSize = true;
            this.reportSectionsNoExport.Location = new System.Drawing.Point(10, 28);
            this.reportSectionsNoExport.Name = "reportSectionsNoExport";
            this.reportSectionsNoExport.Size = new System.Drawing.Size(89, 17);
            this.reportSectionsNoExport.TabIndex = 1;
            this.reportSectionsNoExport.TabStop = true;
            this.reportSectionsNoExport.Text = "&Do not export";
            this.reportSectionsNoExport.UseVisualStyleBackColor = true;
            this.reportSectionsNoExport.CheckedChanged += new EventHandler(this.reportSectionNoExport_CheckedChanged);
            // 
            // reportSectionsIsolate
            // 
            this.reportSectionsIsolate.AutoSize = true;
            this.reportSectionsIsolate.Location = new System.Drawing.Point(123, 6);
            this.reportSectionsIsolate.Name = "reportSectionsIsolate";
            this.reportSectionsIsolate.Size = new System.Drawing.Size(164, 17);
            this.reportSectionsIsolate.TabIndex = 2;
            this.reportSectionsIsolate.Text = "Isolate &Report/Page sections";
            this.reportSectionsIsolate.UseVisualStyleBackColor = true;
            // 
            // groupSectionsExport
            // 
            this.groupSectionsExport.AutoSize = true;
            this.groupSectionsExport.Location = new System.Drawing.Point(10, 7);
            this.groupSectionsExport.Name = "groupSectionsExport";
            this.groupSectionsExport.Size = new System.Drawing.Size(55, 17);
            this.groupSectionsExport.TabIndex = 0;
            this.groupSectionsExport.TabStop = true;
            this.groupSectionsExport.Text = "E&xport";
            this.groupSectionsExport.UseVisualStyleBackColor = true;
            // 
            // groupSectionsNoExport
            // 
            this.groupSectionsNoExport.AutoSize = true;
            this.groupSectionsNoExport.Location = new System.Drawing.Point(10, 30);
            this.groupSectionsNoExport.Name = "groupSectionsNoExport";
            this.groupSectionsNoExport.Size = new System.Drawing.Size(89, 17);
            this.groupSectionsNoExport.TabIndex = 1;
            this.groupSectionsNoExport.TabStop = true;
            this.groupSectionsNoExport.Text = "Do &not export";
            this.groupSectionsNoExport.UseVisualStyleBackColor = true;
            this.groupSectionsNoExport.CheckedChanged += new EventHandler(this.groupSectionNoExport_CheckedChanged);
            // 
            // groupSectionsIsolate
            // 
            this.groupSectionsIsolate.AutoSize = true;
            this.groupSectionsIsolate.Location = new System.Drawing.Point(123, 8);
            this.groupSectionsIsolate.Name = "groupSectionsIsolate";
            this.groupSectionsIsolate.Size = new System.Drawing.Size(131, 17);
            this.groupSectionsIsolate.TabIndex = 2;
            this.groupSectionsIsolate.Text = "Isolate &Group sections";
            this.groupSectionsIsolate.UseVisualStyleBackColor = true;
            // 
            // groupSectionLabel
            // 
            this.groupSectionLabel.AutoSize = true;
            this.groupSectionLabel.Location = new System.Drawing.Point(18, 198);
            this.groupSectionLabel.Name = "groupSectionLabel";
            this.groupSectionLabel.Size = new System.Drawing.Size(81, 13);
            this.groupSectionLabel.TabIndex = 5;
            this.groupSectionLabel.Text = "Group sections:";
            // 
            // reportSectionsPanel
            // 
            this.reportSectionsPanel.Controls.Add(this.reportSectionsExport);
            this.reportSectionsPanel.Controls.Add(this.reportSectionsNoExport);
            this.reportSectionsPanel.Controls.Add(this.reportSectionsIsolate);
            this.reportSectionsPanel.Location = new System.Drawing.Point(21, 145);
            this.reportSectionsPanel.Name = "reportSectionsPanel";
            this.reportSectionsPanel.Size = new System.Drawing.Size(335, 50);
            this.reportSectionsPanel.TabIndex = 13;
            // 
            // groupSectionsPanel
            // 
            this.groupSectionsPanel.Controls.Add(this.groupSectionsExport);
            this.groupSectionsPanel.Controls.Add(this.groupSectionsNoExport);
            this.groupSectionsPanel.Controls.Add(this.groupSectionsIsolate);
            this.groupSectionsPanel.Location = new System.Drawing.Point(21, 212);
            this.groupSectionsPanel.Name = "groupSectionsPanel";
            this.groupSectionsPanel.Size = new System.Drawing.Size(335, 50);
            this.groupSectionsPanel.TabIndex = 14;
            // 
            // ExportCSVOptionsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(401, 268);
            this.Controls.Add(this.groupSectionsPanel);
            this.Controls.Add(this.reportSectionsPanel);
            this.Controls.Add(this.groupSectionLabel);
            this.Controls.Add(this.reportSectionLabel);
            this.Controls.Add(this.modeLabel);
            this.Controls.Add(this.modeComboBox);
            this.Controls.Add(this.characterOptionsGroupBox);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.okButton);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ExportCSVOptionsForm";
            this.Text = "Separated Values Export Options";
            this.Load += new EventHandler(this.ExportCSVOptionsForm_Load);
            this.characterOptionsGroupBox.ResumeLayout(false);
            this.characterOptionsGroupBox.PerformLayout();
            this.reportSectionsPanel.ResumeLayout(false);
            this.reportSectionsPanel.PerformLayout();
            this.groupSectionsPanel.ResumeLayout(false);
            this.groupSectionsPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion Windows Form Designer generated code
    }
}
