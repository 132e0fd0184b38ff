/*
 * Collects Crystal Reports data-only Excel export settings into a DataOnlyExcelExportFormatOptions
 * object through a dialog. On load it fills the column-width combo box with report sections,
 * adding one header and one footer entry per group in the owner's report. It also binds eight
 * check boxes to the options object and sets defaults. Picking Typical or Minimal sets the check
 * boxes in a batch guarded by a flag, while a manual check box change switches the preset to
 * Custom. OK copies the column-width choice into the options and closes with DialogResult.OK,
 * unless the constant width cannot be read.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace RenteTo.Reporting
{
    internal class ExportDataOnlyExcelOptionsForm : Form
    {
        public ExportDataOnlyExcelOptionsForm()
        {
            // The options object must exist before Load binds the check boxes to it. If
            // FormatOptions is replaced after Load, the bindings stay on the earlier object.
            FormatOptions = new DataOnlyExcelExportFormatOptionsClass();
            InitializeComponent();
            // Runs after InitializeComponent because the text box only exists from then on.
            ExportFormCommon.EnforcePointSize(constantColumnWidthTextBox);
        }

        public DataOnlyExcelExportFormatOptions FormatOptions { get; set; }

        private void okButton_Click(object sender, EventArgs e)
        {
            FormatOptions.UseConstantColWidth = constantColumnWidth.Checked;
            if (constantColumnWidth.Checked)
            {
                int widthInTwips;
                // On failure the method returns without setting DialogResult, so the dialog stays
                // open for correction. UseConstantColWidth has already been written by then.
                if (!ExportFormCommon.GetColumnWidth(constantColumnWidthTextBox, out widthInTwips))
                {
                    return;
                }
                FormatOptions.ConstantColWidth = widthInTwips;
            }
            else
            {
                // SelectedValue yields the item's SectionKind because Load sets ValueMember to
                // "SectionKind".
                FormatOptions.BaseAreaType =
                    (CrAreaSectionKindEnum)columnWidthBasedOnComboBox.SelectedValue;

                // Set the BaseAreaGroupNumber only if the base area is either group header
                // or group footer.
                if ((FormatOptions.BaseAreaType == CrAreaSectionKindEnum.crAreaSectionKindGroupHeader)
                 || (FormatOptions.BaseAreaType == CrAreaSectionKindEnum.crAreaSectionKindGroupFooter))
                {
                    // Only group entries carry a number; all others leave BaseAreaGroupNumber at
                    // 0. With two groups, choosing "Group Footer #2" gives GroupFooter and 2.
                    FormatOptions.BaseAreaGroupNumber =
                        (((ColumnWidthBasedOnSelection)columnWidthBasedOnComboBox.SelectedItem)
                        .BaseAreaGroupNumber);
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

        /// <summary>
        /// Shows or hides the check-box area by changing the height by 195 pixels and flipping the
        /// arrows in the button text. The form starts expanded, with a 308-pixel client height and
        /// the text "Options &lt;&lt;&lt;", so the first click collapses it. A height under 150
        /// marks the collapsed state.
        /// </summary>
        private void optionsButton_Click(object sender, EventArgs e)
        {
            Size currentSize = Size;
            if (currentSize.Height < 150)
            {
                currentSize.Height += 195;
                optionsButton.Text = optionsButton.Text.Replace(">>>", "<<<");
            }
            else
            {
                currentSize.Height -= 195;
                optionsButton.Text = optionsButton.Text.Replace("<<<", ">>>");
            }
            Size = currentSize;
        }

        private void ExportDataOnlyExcelOptionsForm_Load(object sender, EventArgs e)
        {
            columnWidthBasedOn.CheckedChanged += ColumnWidthTypeChanged;
            
            // Set before ExcelFormatChanged is attached, so no preset overwrites the options
            // object's starting values.
            custom.Checked = true;
            columnWidthBasedOn.Checked = true;

            columnWidthBasedOnComboBox.DisplayMember = "Text";
            columnWidthBasedOnComboBox.ValueMember = "SectionKind";

            // Owner must be an ExportMainForm: another owner type throws an InvalidCastException,
            // and no owner leads to a NullReferenceException.
            int groupCount = ((ExportMainForm)Owner).Report.ReportClientDocument.DataDefController.DataDefinition.Groups.Count;
            // Each list item is displayed by Text and valued by SectionKind. Details is the
            // initial choice.
            columnWidthBasedOnComboBox.DataSource = ColumnWidthBasedOnSelection.GetSelections(groupCount);
            columnWidthBasedOnComboBox.SelectedValue = CrAreaSectionKindEnum.crAreaSectionKindDetail;

            constantColumnWidthTextBox.Text = "36.0";

            // These are two-way bindings, so each check box starts from, and writes back to, the
            // named FormatOptions property.
            exportObjectFormatting.DataBindings.Add("Checked",
                FormatOptions, "ExportObjectFormatting");
            exportImages.DataBindings.Add("Checked", FormatOptions, "ExportImages");
            useWorksheetFunctions.DataBindings.Add("Checked",
                FormatOptions, "UseWorksheetFunctionsForSummaries");
            maintainRelativeObjectPosition.DataBindings.Add("Checked",
                FormatOptions, "MaintainRelativeObjectPosition");
            maintainColumnAlignment.DataBindings.Add("Checked", FormatOptions,
                "MaintainColumnAlignment");
            exportPageHeaderFooter.DataBindings.Add("Checked",
                FormatOptions, "ExportPageHeaderAndFooter");
            simplifyPageHeaders.DataBindings.Add("Checked", FormatOptions,
                "SimplifyPageHeaders");
            showGroupOutlines.DataBindings.Add("Checked", FormatOptions, "ShowGroupOutlines");

            // Attached only after the bindings have set the initial check states. Otherwise
            // loading would fire the handlers and switch the preset to Custom.
            typical.CheckedChanged += ExcelFormatChanged;
            minimal.CheckedChanged += ExcelFormatChanged;

            exportObjectFormatting.CheckedChanged += OptionsCheckedChanged;
            exportImages.CheckedChanged += OptionsCheckedChanged;
            useWorksheetFunctions.CheckedChanged += OptionsCheckedChanged;
            maintainRelativeObjectPosition.CheckedChanged += OptionsCheckedChanged;
            maintainColumnAlignment.CheckedChanged += OptionsCheckedChanged;
            exportPageHeaderFooter.CheckedChanged += OptionsCheckedChanged;
            simplifyPageHeaders.CheckedChanged += OptionsCheckedChanged;
            showGroupOutlines.CheckedChanged += OptionsCheckedChanged;
        }

        /// <summary>
        /// True while a preset is writing the check boxes, so OptionsCheckedChanged can ignore
        /// those changes.
        /// </summary>
        private bool _excelFormatChanging;

        /// <summary>
        /// Fires for both the radio button losing its check and the one gaining it; only the
        /// checked preset's block runs. Custom has no block, so choosing it leaves the current
        /// values alone. Each preset also resets the constant width text to 36.0.
        /// </summary>
        private void ExcelFormatChanged(object sender, EventArgs e)
        {
            _excelFormatChanging = true;

            if (typical.Checked)
            {
                constantColumnWidthTextBox.Text = "36.0";
                exportObjectFormatting.Checked = true;
                exportImages.Checked = false;
                useWorksheetFunctions.Checked = true;
                maintainRelativeObjectPosition.Checked = false;
                maintainColumnAlignment.Checked = true;
                exportPageHeaderFooter.Checked = true;
                simplifyPageHeaders.Checked = true;
                showGroupOutlines.Checked = false;
            }

            if (minimal.Checked)
            {
                constantColumnWidthTextBox.Text = "36.0";
                exportObjectFormatting.Checked = false;
                exportImages.Checked = false;
                useWorksheetFunctions.Checked = true;
                maintainRelativeObjectPosition.Checked = false;
                maintainColumnAlignment.Checked = false;
                exportPageHeaderFooter.Checked = false;
                simplifyPageHeaders.Checked = false;
                showGroupOutlines.Checked = false;
            }

            _excelFormatChanging = false;
        }

        /// <summary>
        /// Exactly one of the two width inputs is enabled, following the radio button.
        /// </summary>
        private void ColumnWidthTypeChanged(object sender, EventArgs e)
        {
            constantColumnWidthTextBox.Enabled = !columnWidthBasedOn.Checked;
            columnWidthBasedOnComboBox.Enabled = columnWidthBasedOn.Checked;
        }

        /// <summary>
        /// Any check box change made by the user moves the preset to Custom, because the values no
        /// longer match Typical or Minimal.
        /// </summary>
        private void OptionsCheckedChanged(object sender, EventArgs e)
        {
            if (_excelFormatChanging == false)
            {
                custom.Checked = true;
            }
        }

        private IContainer components;
        private Button okButton;
        private CheckBox exportObjectFormatting;
        private CheckBox exportImages;
        private CheckBox useWorksheetFunctions;
        private CheckBox maintainRelativeObjectPosition;
        private CheckBox maintainColumnAlignment;
        private CheckBox exportPageHeaderFooter;
        private CheckBox simplifyPageHeaders;
        private CheckBox showGroupOutlines;
        private RadioButton typical;
        private RadioButton minimal;
        private RadioButton custom;
        private GroupBox excelFormatGroupBox;
        private RadioButton columnWidthBasedOn;
        private RadioButton constantColumnWidth;
        private ComboBox columnWidthBasedOnComboBox;
        private TextBox constantColumnWidthTextBox;
        private Label optionsLine;
        private Label options;
        private GroupBox columnWidthGroupBox;
        private Button cancelButton;
        private Button optionsButton;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds and places the controls. Only the OK, Cancel, Options and Load handlers are wired
        /// here; the others are attached in Load.
        /// </summary>
        private void InitializeComponent()
        {
            this.okButton = new Button();
            this.exportObjectFormatting = new CheckBox();
            this.exportImages = new CheckBox();
            this.useWorksheetFunctions = new CheckBox();
            this.maintainRelativeObjectPosition = new CheckBox();
            this.maintainColumnAlignment = new CheckBox();
            this.exportPageHeaderFooter = new CheckBox();
            this.simplifyPageHeaders = new CheckBox();
            this.showGroupOutlines = new CheckBox();
            this.typical = new RadioButton();
            this.minimal = new RadioButton();
            this.custom = new RadioButton();
            this.excelFormatGroupBox = new GroupBox();
            this.columnWidthBasedOn = new RadioButton();
            this.constantColumnWidth = new RadioButton();
            this.columnWidthBasedOnComboBox = new ComboBox();
            this.constantColumnWidthTextBox = new TextBox();
            this.optionsLine = new Label();
            this.options = new Label();
            this.columnWidthGroupBox = new GroupBox();
            this.cancelButton = new Button();
            this.optionsButton = new Button();
            this.excelFormatGroupBox.SuspendLayout();
            this.columnWidthGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // okButton
            // 
            this.okButton.Location = new Point(433, 17);
            this.okButton.Name = "okButton";
            this.okButton.Size = new Size(75, 23);
            this.okButton.TabIndex = 0;
            this.okButton.Text = "OK";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new EventHandler(this.okButton_Click);
            // 
            // exportObjectFormatting
            // 
            this.exportObjectFormatting.AutoSize = true;
            this.exportObjectFormatting.Location = new Point(18, 215);
            this.exportObjectFormatting.Name = "exportObjectFormatting";
            this.exportObjectFormatting.Size = new Size(137, 17);
            this.exportObjectFormatting.TabIndex = 4;
            this.exportObjectFormatting.Text = "Export object &formatting";
            this.exportObjectFormatting.UseVisualStyleBackColor = true;
            // 
            // exportImages
            // 
            this.exportImages.AutoSize = true;
            this.exportImages.Location = new Point(18, 238);
            this.exportImages.Name = "exportImages";
            this.exportImages.Size = new Size(92, 17);
            this.exportImages.TabIndex = 5;
            this.exportImages.Text = "Export &images";
            this.exportImages.UseVisualStyleBackColor = true;
            // 
            // useWorksheetFunctions
            // 
            this.useWorksheetFunctions.AutoSize = true;
            this.useWorksheetFunctions.Location = new Point(18, 261);
            this.useWorksheetFunctions.Name = "useWorksheetFunctions";
            this.useWorksheetFunctions.Size = new Size(210, 17);
            this.useWorksheetFunctions.TabIndex = 6;
            this.useWorksheetFunctions.Text = "&Use worksheet functions for summaries";
            this.useWorksheetFunctions.UseVisualStyleBackColor = true;
            // 
            // maintainRelativeObjectPosition
            // 
            this.maintainRelativeObjectPosition.AutoSize = true;
            this.maintainRelativeObjectPosition.Location = new Point(18, 284);
            this.maintainRelativeObjectPosition.Name = "maintainRelativeObjectPosition";
            this.maintainRelativeObjectPosition.Size = new Size(174, 17);
            this.maintainRelativeObjectPosition.TabIndex = 7;
            this.maintainRelativeObjectPosition.Text = "Maintain &relative object position";
            this.maintainRelativeObjectPosition.UseVisualStyleBackColor = true;
            // 
            // maintainColumnAlignment
            // 
            this.maintainColumnAlignment.AutoSize = true;
            this.maintainColumnAlignment.Location = new Point(259, 215);
            this.maintainColumnAlignment.Name = "maintainColumnAlignment";
            this.maintainColumnAlignment.Size = new Size(151, 17);
            this.maintainColumnAlignment.TabIndex = 8;
            this.maintainColumnAlignment.Text = "&Maintain column alignment";
            this.maintainColumnAlignment.UseVisualStyleBackColor = true;
            // 
            // exportPageHeaderFooter
            // 
            this.exportPageHeaderFooter.AutoSize = true;
            this.exportPageHeaderFooter.Location = new Point(259, 238);
            this.exportPageHeaderFooter.Name = "exportPageHeaderFooter";
            this.exportPageHeaderFooter.Size = new Size(197, 17);
            this.exportPageHeaderFooter.TabIndex = 9;
            this.exportPageHeaderFooter.Text = "Export &page header and page footer";
            this.exportPageHeaderFooter.UseVisualStyleBackColor = true;
            // 
            // simplifyPageHeaders
            // 
            this.simplifyPageHeaders.AutoSize = true;
            this.simplifyPageHeaders.Location = new Point(259, 261);
            this.simplifyPageHeaders.Name = "simplifyPageHeaders";
            this.simplifyPageHeaders.Size = new Size(129, 17);
            this.simplifyPageHeaders.TabIndex = 10;
            this.simplifyPageHeaders.Text = "&Simplify page headers";
            this.simplifyPageHeaders.UseVisualStyleBackColor = true;
            // 
            // showGroupOutlines
            // 
            this.showGroupOutlines.AutoSize = true;
            this.showGroupOutlines.Location = new Point(259, 284);
            this.showGroupOutlines.Name = "showGroupOutlines";
            this.showGroupOutlines.Size = new Size(122, 17);
            this.showGroupOutlines.TabIndex = 11;
            this.showGroupOutlines.Text = "Show &group outlines";
            this.showGroupOutlines.UseVisualStyleBackColor = true;
            // 
            // typical
            // 
            this.typical.AutoSize = true;
            this.typical.Location = new Point(6, 19);
            this.typical.Name = "typical";
            this.typical.Size = new Size(276, 17);
            this.typical.TabIndex = 0;
            this.typical.TabStop = true;
            this.typical.Text = "Typical: Data is exported with default options applied.";
            this.typical.UseVisualStyleBackColor = true;
            // 
            // minimal
            // 
            this.minimal.AutoSize = true;
            this.minimal.Location = new Point(6, 42);
            this.minimal.Name = "minimal";
            this.minimal.Size = new Size(269, 17);
            this.minimal.TabIndex = 1;
            this.minimal.TabStop = true;
            this.minimal.Text = "Minimal: Data is exported with no formatting applied.";
            this.minimal.UseVisualStyleBackColor = true;
            // 
            // custom
            // 
            this.custom.AutoSize = true;
            this.custom.Location = new Point(6, 65);
            this.custom.Name = "custom";
            this.custom.Size = new Size(288, 17);
            this.custom.TabIndex = 2;
            this.custom.TabStop = true;
            this.custom.Text = "Custom: Data is exported according to selected options.";
            this.custom.UseVisualStyleBackColor = true;
            // 
            // excelFormatGroupBox
            // 
            this.excelFormatGroupBox.Controls.Add(this.custom);
            this.excelFormatGroupBox.Controls.Add(this.typical);
            this.excelFormatGroupBox.Controls.Add(this.minimal);
            this.excelFormatGroupBox.Location = new Point(12, 12);
            this.excelFormatGroupBox.Name = "excelFormatGroupBox";
            this.excelFormatGroupBox.Size = new Size(415, 95);
            this.excelFormatGroupBox.TabIndex = 12;
            this.excelFormatGroupBox.TabStop = false;
            this.excelFormatGroupBox.Text = "&Excel Format";
            // 
            // columnWidthBasedOn
            // 
            this.columnWidthBasedOn.AutoSize = true;
            this.columnWidthBasedOn.Location = new Point(6, 20);
            this.columnWidthBasedOn.Name = "columnWidthBasedOn";
            this.columnWidthBasedOn.Size = new Size(207, 17);
            this.columnWidthBasedOn.TabIndex = 0;
            this.columnWidthBasedOn.TabStop = true;
            this.columnWidthBasedOn.Text = "Column width based on &objects in the :";
            this.columnWidthBasedOn.UseVisualStyleBackColor = true;
            // 
            // constantColumnWidth
            // 
            this.constantColumnWidth.AutoSize = true;
            this.constantColumnWidth.Location = new Point(6, 47);
            this.constantColumnWidth.Name = "constantColumnWidth";
            this.constantColumnWidth.Size = new Size(186, 17);
            this.constantColumnWidth.TabIndex = 2;
            this.constantColumnWidth.TabStop = true;
            this.constantColumnWidth.Text = "&Constant column width (in points) :";
            this.constantColumnWidth.UseVisualStyleBackColor = true;
            // 
            // columnWidthBasedOnComboBox
            // 
            this.columnWidthBasedOnComboBox.DropDownStyle = ComboBoxStyle.DropDownList;
            this.columnWidthBasedOnComboBox.FormattingEnabled = true;
            this.columnWidthBasedOnComboBox.Location = new Point(247, 19);
            this.columnWidthBasedOnComboBox.Name = "columnWidthBasedOnComboBox";
            this.columnWidthBasedOnComboBox.Size = new Size(175, 21);
            this.columnWidthBasedOnComboBox.TabIndex = 1;
            // 
            // constantColumnWidthTextBox
            // 
            this.constantColumnWidthTextBox.Location = new Point(247, 46);
            this.constantColumnWidthTextBox.Name = "constantColumnWidthTextBox";
            this.constantColumnWidthTextBox.Size = new Size(60, 20);
            this.constantColumnWidthTextBox.TabIndex = 3;
            // 
            // optionsLine
            // 
            this.optionsLine.BorderStyle = BorderStyle.Fixed3D;
            this.optionsLine.Location = new Point(58, 122);
            this.optionsLine.Name = "optionsLine";
            this.optionsLine.Size = new Size(450, 2);
            this.optionsLine.TabIndex = 17;
            this.optionsLine.Text = "line";
            // 
            // options
            // 
            this.options.AutoSize = true;
            this.options.Location = new Point(9, 115);
            this.options.Name = "options";
            this.options.Size = new Size(43, 13);
            this.options.TabIndex = 18;
            this.options.Text = "Options";
            // 
            // columnWidthGroupBox
            // 
            this.columnWidthGroupBox.Controls.Add(this.columnWidthBasedOn);
            this.columnWidthGroupBox.Controls.Add(this.constantColumnWidth);
            this.columnWidthGroupBox.Controls.Add(this.columnWidthBasedOnComboBox);
            this.columnWidthGroupBox.Controls.Add(this.constantColumnWidthTextBox);
            this.columnWidthGroupBox.Location = new Point(12, 136);
            this.columnWidthGroupBox.Name = "columnWidthGroupBox";
            this.columnWidthGroupBox.Size = new Size(496, 73);
            this.columnWidthGroupBox.TabIndex = 3;
            this.columnWidthGroupBox.TabStop = false;
            this.columnWidthGroupBox.Text = "Column &width";
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new Point(433, 46);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(75, 23);
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.cancelButton_Click);
            // 
            // optionsButton
            // 
            this.optionsButton.Location = new Point(433, 75);
            this.optionsButton.Name = "optionsButton";
            this.optionsButton.Size = new Size(75, 23);
            this.optionsButton.TabIndex = 2;
            this.optionsButton.Text = "Options <<<";
            this.optionsButton.UseVisualStyleBackColor = true;
            this.optionsButton.Click += new EventHandler(this.optionsButton_Click);
            // 
            // ExportDataOnlyExcelOptionsForm
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(522, 308);
            this.Controls.Add(this.optionsButton);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.columnWidthGroupBox);
            this.Controls.Add(this.options);
            this.Controls.Add(this.optionsLine);
            this.Controls.Add(this.excelFormatGroupBox);
            this.Controls.Add(this.showGroupOutlines);
            this.Controls.Add(this.simplifyPageHeaders);
            this.Controls.Add(this.exportPageHeaderFooter);
            this.Controls.Add(this.maintainColumnAlignment);
            this.Controls.Add(this.maintainRelativeObjectPosition);
            this.Controls.Add(this.useWorksheetFunctions);
            this.Controls.Add(this.exportImages);
            this.Controls.Add(this.exportObjectFormatting);
            this.Controls.Add(this.okButton);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ExportDataOnlyExcelOptionsForm";
            this.Text = "Excel Format Options";
            this.Load += new EventHandler(this.ExportDataOnlyExcelOptionsForm_Load);
            this.excelFormatGroupBox.ResumeLayout(false);
            this.excelFormatGroupBox.PerformLayout();
            this.columnWidthGroupBox.ResumeLayout(false);
            this.columnWidthGroupBox.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// One entry of the column-width combo box, pairing its display text with a section kind
        /// and, for group sections, a group number.
        /// </summary>
        private class ColumnWidthBasedOnSelection
        {
            public int BaseAreaGroupNumber;

            private ColumnWidthBasedOnSelection(string text,
                CrAreaSectionKindEnum sectionKind)
            {
                Text = text;
                SectionKind = sectionKind;
            }

            private ColumnWidthBasedOnSelection(string text,
                CrAreaSectionKindEnum sectionKind, int baseAreaGroupNumber)
            {
                Text = text;
                SectionKind = sectionKind;
                BaseAreaGroupNumber = baseAreaGroupNumber;
            }

            public string Text { get; private set; }
            public CrAreaSectionKindEnum SectionKind { get; private set; }

            /// <summary>
            /// Lists the sections in report order. Group headers run from outer to inner and
            /// footers from inner to outer, mirroring how groups nest. With groupCount 2 the list
            /// is Report Header, Page Header, Group Header #1, #2, Details, Group Footer #2, #1,
            /// Page Footer, Report Footer, which is nine entries. With groupCount 0 it is five.
            /// </summary>
            public static ColumnWidthBasedOnSelection[] GetSelections(int groupCount)
            {
                List<ColumnWidthBasedOnSelection> selections =
                    new List<ColumnWidthBasedOnSelection>();

                selections.Add(new ColumnWidthBasedOnSelection(
                    "Report Header", CrAreaSectionKindEnum.crAreaSectionKindReportHeader));
                selections.Add(new ColumnWidthBasedOnSelection(
                    "Page Header", CrAreaSectionKindEnum.crAreaSectionKindPageHeader));

                for (int i = 1; i <= groupCount; i++)
                    selections.Add(new ColumnWidthBasedOnSelection("Group Header #" + i.ToString(),
                    CrAreaSectionKindEnum.crAreaSectionKindGroupHeader, i));

                selections.Add(new ColumnWidthBasedOnSelection(
                    "Details", CrAreaSectionKindEnum.crAreaSectionKindDetail));

                // Counts down so footers close the groups in the reverse order of their headers.
                for (int i = groupCount; i > 0; i--)
                    selections.Add(new ColumnWidthBasedOnSelection("Group Footer #" + i.ToString(),
                    CrAreaSectionKindEnum.crAreaSectionKindGroupFooter, i));

                selections.Add(new ColumnWidthBasedOnSelection(
                    "Page Footer", CrAreaSectionKindEnum.crAreaSectionKindPageFooter));
                selections.Add(new ColumnWidthBasedOnSelection(
                    "Report Footer", CrAreaSectionKindEnum.crAreaSectionKindReportFooter));

                return selections.ToArray();
            }
        }
    }
}
