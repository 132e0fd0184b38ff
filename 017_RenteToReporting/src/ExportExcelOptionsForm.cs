/*
 * Shows a modal dialog that edits a Crystal Reports Excel export options object. The constructor
 * creates a default options object and attaches input filters. Load copies that object's values
 * into the controls and builds the section list from the owning report's group count. The OK
 * handler validates the controls and writes them back. The caller reads FormatOptions after
 * ShowDialog returns OK; Cancel closes with DialogResult.Cancel.
 */
using System;
using System.Windows.Forms;
using CrystalDecisions.ReportAppServer.Controllers;
using CrystalDecisions.ReportAppServer.DataDefModel;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace RenteTo.Reporting
{
    internal partial class ExportExcelOptionsForm : Form
    {
        public ExportExcelOptionsForm()
        {
            FormatOptions = new ExcelExportFormatOptionsClass();
            InitializeComponent();
            // The filters attach to text boxes created by InitializeComponent, so these calls must
            // follow it.
            ExportFormCommon.EnforcePointSize(constantColumnWidthTextBox);
            ExportFormCommon.EnforceInteger(fromPageTextBox);
            ExportFormCommon.EnforceInteger(toPageTextBox);
        }

        /// <summary>
        /// Read once in Load to fill the controls and written by the OK handler, so a value
        /// assigned before the dialog is shown becomes its starting state.
        /// </summary>
        public ExcelExportFormatOptions FormatOptions { get; set; }

        private void ExportExcelOptionsForm_Load(object sender, EventArgs e)
        {
            columnWidthBasedOn.Checked = true;
            allPages.Checked = true;
            columnWidthBasedOnComboBox.DisplayMember = "Text";
            columnWidthBasedOnComboBox.ValueMember = "SectionKind";
            // The dialog must be shown with an ExportMainForm as Owner. The report's group count
            // sets how many Group Header and Group Footer entries the list offers; for example,
            // two groups give ten entries.
            ExportMainForm viewer = (ExportMainForm)Owner;
            ISCRDataDefController dataDefController = viewer.Report.ReportClientDocument.DataDefController;
            ISCRGroups groups = dataDefController.DataDefinition.Groups;
            columnWidthBasedOnComboBox.DataSource = ColumnWidthBasedOnSelection.GetSelections(groups.Count);
            // DisplayMember and ValueMember are set before DataSource, so SelectedValue matches
            // the options' BaseAreaType against each entry's SectionKind.
            columnWidthBasedOnComboBox.SelectedValue = FormatOptions.BaseAreaType;
            constantColumnWidthTextBox.Enabled = false;
            // The default of 36 points becomes 720 twips in GetColumnWidth.
            constantColumnWidthTextBox.Text = "36.0";
            exportPageHeadersComboBox.DisplayMember = "Text";
            exportPageHeadersComboBox.ValueMember = "PageAreaKind";
            exportPageHeadersComboBox.DataSource = ExportPageHeaderSelection.GetSelections();
            exportPageHeadersComboBox.SelectedValue = FormatOptions.ExportPageAreaPairType;
            createPageBreaks.Checked = FormatOptions.ExportPageBreaks;
            convertDateValues.Checked = FormatOptions.ConvertDatesToStrings;
            showGridlines.Checked = FormatOptions.ShowGridlines;
            fromPageTextBox.Text = "1";
            toPageTextBox.Text = "1";
            fromPageTextBox.Enabled = false;
            toPageTextBox.Enabled = false;
        }

        private void columnWidthBasedOn_CheckedChanged(object sender, EventArgs e)
        {
            columnWidthBasedOnComboBox.Enabled = columnWidthBasedOn.Checked;
            constantColumnWidthTextBox.Enabled = !columnWidthBasedOn.Checked;
        }

        private void allPages_CheckedChanged(object sender, EventArgs e)
        {
            fromPageTextBox.Enabled = !allPages.Checked;
            toPageTextBox.Enabled = !allPages.Checked;
        }

        private void okButton_Click(object sender, EventArgs e)
        {
            int fromPage;
            int toPage;
            // A failed check below returns before DialogResult is set, so the dialog stays open,
            // but any fields already assigned keep their new values.
            FormatOptions.UseConstantColWidth = constantColumnWidth.Checked;
            if (constantColumnWidth.Checked)
            {
                if (!ExportFormCommon.GetColumnWidth(constantColumnWidthTextBox, out int twips))
                {
                    return;
                }
                FormatOptions.ConstantColWidth = twips;
            }
            else
            {
                FormatOptions.BaseAreaType = (CrAreaSectionKindEnum)columnWidthBasedOnComboBox.SelectedValue;
                // Only group sections carry a group number. It is read from the selected item
                // because SelectedValue holds only the section kind, which every group header, or
                // every group footer, shares.
                if ((FormatOptions.BaseAreaType == CrAreaSectionKindEnum.crAreaSectionKindGroupHeader) || (FormatOptions.BaseAreaType == CrAreaSectionKindEnum.crAreaSectionKindGroupFooter))
                {
                    FormatOptions.BaseAreaGroupNumber = ((ColumnWidthBasedOnSelection)columnWidthBasedOnComboBox.SelectedItem).BaseAreaGroupNumber;
                }
            }
            FormatOptions.ExportPageAreaPairType = (CrExportPageAreaKindEnum)exportPageHeadersComboBox.SelectedValue;
            FormatOptions.ExportPageBreaks = createPageBreaks.Checked;
            FormatOptions.ConvertDatesToStrings = convertDateValues.Checked;
            FormatOptions.ShowGridlines = showGridlines.Checked;
            // With All pages checked, StartPageNumber and EndPageNumber are left unchanged.
            // Otherwise both boxes must parse to numbers of at least 1.
            if (fromPageToPage.Checked)
            {
                if (!ExportFormCommon.GetPageNumber(fromPageTextBox, out fromPage))
                {
                    return;
                }
                if (!ExportFormCommon.GetPageNumber(toPageTextBox, out toPage))
                {
                    return;
                }
                FormatOptions.StartPageNumber = fromPage;
                FormatOptions.EndPageNumber = toPage;
            }
            // Setting DialogResult and closing ends the caller's ShowDialog with that result.
            DialogResult = DialogResult.OK;
            Close();
        }

        private void cancelButton_Click(object sender, EventArgs e)
        {
            DialogResult = DialogResult.Cancel;
            Close();
        }
    }
}
