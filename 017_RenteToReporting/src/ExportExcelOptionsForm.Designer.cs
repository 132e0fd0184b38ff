using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using CrystalDecisions.ReportAppServer.ReportDefModel;

namespace RenteTo.Reporting
{
    partial class ExportExcelOptionsForm
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code
        private class ColumnWidthBasedOnSelection
        {
            public int BaseAreaGroupNumber;

            private ColumnWidthBasedOnSelection(string text, CrAreaSectionKindEnum sectionKind)
            {
                Text = text;
                SectionKind = sectionKind;
            }

            private ColumnWidthBasedOnSelection(string text, CrAreaSectionKindEnum sectionKind, int baseAreaGroupNumber)
            {
                Text = text;
                SectionKind = sectionKind;
                BaseAreaGroupNumber = baseAreaGroupNumber;
            }

            public string Text { get; set; }

            public CrAreaSectionKindEnum SectionKind { get; set; }

            public static ColumnWidthBasedOnSelection[] GetSelections(int groupCount)
            {
                List<ColumnWidthBasedOnSelection> list = new List<ColumnWidthBasedOnSelection>();
                list.Add(new ColumnWidthBasedOnSelection("Whole Report", CrAreaSectionKindEnum.crAreaSectionKindWholeReport));
                list.Add(new ColumnWidthBasedOnSelection("Report Header", CrAreaSectionKindEnum.crAreaSectionKindReportHeader));
                list.Add(new ColumnWidthBasedOnSelection("Page Header", CrAreaSectionKindEnum.crAreaSectionKindPageHeader));
                for (int i = 1; i <= groupCount; i++)
                {
                    list.Add(new ColumnWidthBasedOnSelection("Group Header #" + i, CrAreaSectionKindEnum.crAreaSectionKindGroupHeader, i));
                }
                list.Add(new ColumnWidthBasedOnSelection("Details", CrAreaSectionKindEnum.crAreaSectionKindDetail));
                for (int j = groupCount; j > 0; j--)
                {
                    list.Add(new ColumnWidthBasedOnSelection("Group Footer #" + j, CrAreaSectionKindEnum.crAreaSectionKindGroupFooter, j));
                }
                list.Add(new ColumnWidthBasedOnSelection("Page Footer", CrAreaSectionKindEnum.crAreaSectionKindPageFooter));
                list.Add(new ColumnWidthBasedOnSelection("Report Footer", CrAreaSectionKindEnum.crAreaSectionKindReportFooter));
                return list.ToArray();
            }
        }

        private class ExportPageHeaderSelection
        {
            private ExportPageHeaderSelection(string text, CrExportPageAreaKindEnum pageAreaKind)
            {
                Text = text;
                PageAreaKind = pageAreaKind;
            }

            public string Text { get; private set; }

            public CrExportPageAreaKindEnum PageAreaKind { get; private set; }

            public static ExportPageHeaderSelection[] GetSelections()
            {
                return new List<ExportPageHeaderSelection> { new ExportPageHeaderSelection("None", CrExportPageAreaKindEnum.crExportPageAreaKindNone), new ExportPageHeaderSelection("Once per report", CrExportPageAreaKindEnum.crExportPageAreaKindOncePerReport), new ExportPageHeaderSelection("On each page", CrExportPageAreaKindEnum.crExportPageAreaKindOnEachPage) }.ToArray();
            }
        }
        private void InitializeComponent()
        {
            this.columnWidthBasedOn = new System.Windows.Forms.RadioButton();
            this.constantColumnWidth = new System.Windows.Forms.RadioButton();
            this.columnWidthBasedOnComboBox = new System.Windows.Forms.ComboBox();
            this.constantColumnWidthTextBox = new System.Windows.Forms.TextBox();
            this.exportPageHeadersComboBox = new System.Windows.Forms.ComboBox();
            this.createPageBreaks = new System.Windows.Forms.CheckBox();
            this.convertDateValues = new System.Windows.Forms.CheckBox();
            this.showGridlines = new System.Windows.Forms.CheckBox();
            this.allPages = new System.Windows.Forms.RadioButton();
            this.fromPageToPage = new System.Windows.Forms.RadioButton();
            this.fromPageTextBox = new System.Windows.Forms.TextBox();
            this.toPageTextBox = new System.Windows.Forms.TextBox();
            this.columnWidthGroupBox = new System.Windows.Forms.GroupBox();
            this.exportPageHeadersLabel = new System.Windows.Forms.Label();
            this.lineMiddle = new System.Windows.Forms.Label();
            this.pageRangeGroupBox = new System.Windows.Forms.GroupBox();
            this.toLabel = new System.Windows.Forms.Label();
            this.okButton = new System.Windows.Forms.Button();
            this.cancelButton = new System.Windows.Forms.Button();
            this.lineBottom = new System.Windows.Forms.Label();
            this.columnWidthGroupBox.SuspendLayout();
            this.pageRangeGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // columnWidthBasedOn
            // 
            this.columnWidthBasedOn.AutoSize = true;
            this.columnWidthBasedOn.Location = new System.Drawing.Point(6, 20);
            this.columnWidthBasedOn.Name = "columnWidthBasedOn";
            this.columnWidthBasedOn.Size = new System.Drawing.Size(207, 17);
            this.columnWidthBasedOn.TabIndex = 0;
            this.columnWidthBasedOn.TabStop = true;
            this.columnWidthBasedOn.Text = "Column width based on &objects in the :";
            this.columnWidthBasedOn.UseVisualStyleBackColor = true;
            this.columnWidthBasedOn.CheckedChanged += new System.EventHandler(this.columnWidthBasedOn_CheckedChanged);
            // 
            // constantColumnWidth
            // 
            this.constantColumnWidth.AutoSize = true;
            this.constantColumnWidth.Location = new System.Drawing.Point(6, 49);
            this.constantColumnWidth.Name = "constantColumnWidth";
            this.constantColumnWidth.Size = new System.Drawing.Size(186, 17);
            this.constantColumnWidth.TabIndex = 2;
            this.constantColumnWidth.TabStop = true;
            this.constantColumnWidth.Text = "&Constant column width (in points) :";
            this.constantColumnWidth.UseVisualStyleBackColor = true;
            // 
            // columnWidthBasedOnComboBox
            // 
            this.columnWidthBasedOnComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.columnWidthBasedOnComboBox.FormattingEnabled = true;
            this.columnWidthBasedOnComboBox.Location = new System.Drawing.Point(237, 19);
            this.columnWidthBasedOnComboBox.Name = "columnWidthBasedOnComboBox";
            this.columnWidthBasedOnComboBox.Size = new System.Drawing.Size(175, 21);
            this.columnWidthBasedOnComboBox.TabIndex = 1;
            // 
            // constantColumnWidthTextBox
            // 
            this.constantColumnWidthTextBox.Location = new System.Drawing.Point(237, 50);
            this.constantColumnWidthTextBox.Name = "constantColumnWidthTextBox";
            this.constantColumnWidthTextBox.Size = new System.Drawing.Size(60, 20);
            this.constantColumnWidthTextBox.TabIndex = 3;
            // 
            // exportPageHeadersComboBox
            // 
            this.exportPageHeadersComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.exportPageHeadersComboBox.FormattingEnabled = true;
            this.exportPageHeadersComboBox.Location = new System.Drawing.Point(249, 94);
            this.exportPageHeadersComboBox.Name = "exportPageHeadersComboBox";
            this.exportPageHeadersComboBox.Size = new System.Drawing.Size(175, 21);
            this.exportPageHeadersComboBox.TabIndex = 4;
            // 
            // createPageBreaks
            // 
            this.createPageBreaks.AutoSize = true;
            this.createPageBreaks.Location = new System.Drawing.Point(12, 133);
            this.createPageBreaks.Name = "createPageBreaks";
            this.createPageBreaks.Size = new System.Drawing.Size(188, 17);
            this.createPageBreaks.TabIndex = 6;
            this.createPageBreaks.Text = "Create page &breaks for each page";
            this.createPageBreaks.UseVisualStyleBackColor = true;
            // 
            // convertDateValues
            // 
            this.convertDateValues.AutoSize = true;
            this.convertDateValues.Location = new System.Drawing.Point(12, 156);
            this.convertDateValues.Name = "convertDateValues";
            this.convertDateValues.Size = new System.Drawing.Size(166, 17);
            this.convertDateValues.TabIndex = 7;
            this.convertDateValues.Text = "Convert &date values to strings";
            this.convertDateValues.UseVisualStyleBackColor = true;
            // 
            // showGridlines
            // 
            this.showGridlines.AutoSize = true;
            this.showGridlines.Location = new System.Drawing.Point(12, 179);
            this.showGridlines.Name = "showGridlines";
            this.showGridlines.Size = new System.Drawing.Size(94, 17);
            this.showGridlines.TabIndex = 8;
            this.showGridlines.Text = "Show &gridlines";
            this.showGridlines.UseVisualStyleBackColor = true;
            // 
            // allPages
            // 
            this.allPages.AutoSize = true;
            this.allPages.Location = new System.Drawing.Point(6, 19);
            this.allPages.Name = "allPages";
            this.allPages.Size = new System.Drawing.Size(68, 17);
            this.allPages.TabIndex = 0;
            this.allPages.TabStop = true;
            this.allPages.Text = "&All pages";
            this.allPages.UseVisualStyleBackColor = true;
            this.allPages.CheckedChanged += new System.EventHandler(this.allPages_CheckedChanged);
            // 
            // fromPageToPage
            // 
            this.fromPageToPage.AutoSize = true;
            this.fromPageToPage.Location = new System.Drawing.Point(6, 42);
            this.fromPageToPage.Name = "fromPageToPage";
            this.fromPageToPage.Size = new System.Drawing.Size(51, 17);
            this.fromPageToPage.TabIndex = 1;
            this.fromPageToPage.TabStop = true;
            this.fromPageToPage.Text = "&From:";
            this.fromPageToPage.UseVisualStyleBackColor = true;
            // 
            // fromPageTextBox
            // 
            this.fromPageTextBox.Location = new System.Drawing.Point(63, 41);
            this.fromPageTextBox.Name = "fromPageTextBox";
            this.fromPageTextBox.Size = new System.Drawing.Size(50, 20);
            this.fromPageTextBox.TabIndex = 2;
            // 
            // toPageTextBox
            // 
            this.toPageTextBox.Location = new System.Drawing.Point(148, 41);
            this.toPageTextBox.Name = "toPageTextBox";
            this.toPageTextBox.Size = new System.Drawing.Size(50, 20);
            this.toPageTextBox.TabIndex = 3;
            // 
            // columnWidthGroupBox
            // 
            this.columnWidthGroupBox.Controls.Add(this.columnWidthBasedOn);
            this.columnWidthGroupBox.Controls.Add(this.constantColumnWidth);
            this.columnWidthGroupBox.Controls.Add(this.columnWidthBasedOnComboBox);
            this.columnWidthGroupBox.Controls.Add(this.constantColumnWidthTextBox);
            this.columnWidthGroupBox.Location = new System.Drawing.Point(12, 12);
            this.columnWidthGroupBox.Name = "columnWidthGroupBox";
            this.columnWidthGroupBox.Size = new System.Drawing.Size(450, 76);
            this.columnWidthGroupBox.TabIndex = 2;
            this.columnWidthGroupBox.TabStop = false;
            this.columnWidthGroupBox.Text = "Column &width";
            // 
            // exportPageHeadersLabel
            // 
            this.exportPageHeadersLabel.AutoSize = true;
            this.exportPageHeadersLabel.Location = new System.Drawing.Point(9, 97);
            this.exportPageHeadersLabel.Name = "exportPageHeadersLabel";
            this.exportPageHeadersLabel.Size = new System.Drawing.Size(194, 13);
            this.exportPageHeadersLabel.TabIndex = 3;
            this.exportPageHeadersLabel.Text = "Export page headers and page footers :";
            // 
            // lineMiddle
            // 
            this.lineMiddle.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lineMiddle.Location = new System.Drawing.Point(12, 123);
            this.lineMiddle.Name = "lineMiddle";
            this.lineMiddle.Size = new System.Drawing.Size(450, 2);
            this.lineMiddle.TabIndex = 5;
            this.lineMiddle.Text = "label1";
            // 
            // pageRangeGroupBox
            // 
            this.pageRangeGroupBox.Controls.Add(this.toLabel);
            this.pageRangeGroupBox.Controls.Add(this.allPages);
            this.pageRangeGroupBox.Controls.Add(this.fromPageToPage);
            this.pageRangeGroupBox.Controls.Add(this.fromPageTextBox);
            this.pageRangeGroupBox.Controls.Add(this.toPageTextBox);
            this.pageRangeGroupBox.Location = new System.Drawing.Point(249, 133);
            this.pageRangeGroupBox.Name = "pageRangeGroupBox";
            this.pageRangeGroupBox.Size = new System.Drawing.Size(213, 69);
            this.pageRangeGroupBox.TabIndex = 9;
            this.pageRangeGroupBox.TabStop = false;
            this.pageRangeGroupBox.Text = "&Page range";
            // 
            // toLabel
            // 
            this.toLabel.AutoSize = true;
            this.toLabel.Location = new System.Drawing.Point(119, 44);
            this.toLabel.Name = "toLabel";
            this.toLabel.Size = new System.Drawing.Size(23, 13);
            this.toLabel.TabIndex = 11;
            this.toLabel.Text = "To:";
            // 
            // okButton
            // 
            this.okButton.Location = new System.Drawing.Point(306, 220);
            this.okButton.Name = "okButton";
            this.okButton.Size = new System.Drawing.Size(75, 23);
            this.okButton.TabIndex = 0;
            this.okButton.Text = "OK";
            this.okButton.UseVisualStyleBackColor = true;
            this.okButton.Click += new System.EventHandler(this.okButton_Click);
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new System.Drawing.Point(387, 220);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new System.Drawing.Size(75, 23);
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new System.EventHandler(this.cancelButton_Click);
            // 
            // lineBottom
            // 
            this.lineBottom.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lineBottom.Location = new System.Drawing.Point(12, 210);
            this.lineBottom.Name = "lineBottom";
            this.lineBottom.Size = new System.Drawing.Size(450, 2);
            this.lineBottom.TabIndex = 18;
            this.lineBottom.Text = "label1";
            // 
            // ExportExcelOptionsForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(473, 251);
            this.Controls.Add(this.lineBottom);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.okButton);
            this.Controls.Add(this.pageRangeGroupBox);
            this.Controls.Add(this.lineMiddle);
            this.Controls.Add(this.exportPageHeadersLabel);
            this.Controls.Add(this.columnWidthGroupBox);
            this.Controls.Add(this.showGridlines);
            this.Controls.Add(this.convertDateValues);
            this.Controls.Add(this.createPageBreaks);
            this.Controls.Add(this.exportPageHeadersComboBox);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ExportExcelOptionsForm";
            this.Text = "Excel Format Options";
            this.Load += new System.EventHandler(this.ExportExcelOptionsForm_Load);
            this.columnWidthGroupBox.ResumeLayout(false);
            this.columnWidthGroupBox.PerformLayout();
            this.pageRangeGroupBox.ResumeLayout(false);
            this.pageRangeGroupBox.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private RadioButton columnWidthBasedOn;
        private RadioButton constantColumnWidth;
        private ComboBox columnWidthBasedOnComboBox;
        private TextBox constantColumnWidthTextBox;
        private ComboBox exportPageHeadersComboBox;
        private System.Windows.Forms.CheckBox createPageBreaks;
        private System.Windows.Forms.CheckBox convertDateValues;
        private System.Windows.Forms.CheckBox showGridlines;
        private System.Windows.Forms.RadioButton allPages;
        private System.Windows.Forms.RadioButton fromPageToPage;
        private System.Windows.Forms.TextBox fromPageTextBox;
        private System.Windows.Forms.TextBox toPageTextBox;
        private System.Windows.Forms.GroupBox columnWidthGroupBox;
        private System.Windows.Forms.Label exportPageHeadersLabel;
        private Label lineMiddle;
        private System.Windows.Forms.GroupBox pageRangeGroupBox;
        private System.Windows.Forms.Label toLabel;
        private Button okButton;
        private Button cancelButton;
        private Label lineBottom;
    }
}
