using System;
using CrystalDecisions.Windows.Forms;

namespace RenteTo.Reporting
{
    partial class ReportViewerForm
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
        /// Method for supporting designer.
        /// DO NOT MODIFY THE CONTENTS WITH THE CODE EDITOR.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ReportViewerForm));
            this.crystalReportViewer = new CrystalReportViewer();
            this.focusPoint = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // crystalReportViewer
            // 
            this.crystalReportViewer.ActiveViewIndex = -1;
            this.crystalReportViewer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.crystalReportViewer.Cursor = System.Windows.Forms.Cursors.Default;
            this.crystalReportViewer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.crystalReportViewer.Location = new System.Drawing.Point(0, 0);
            this.crystalReportViewer.Name = "crystalReportViewer";
            this.crystalReportViewer.ShowRefreshButton = false;
            this.crystalReportViewer.Size = new System.Drawing.Size(632, 453);
            this.crystalReportViewer.TabIndex = 1;
            this.crystalReportViewer.ToolPanelView = CrystalDecisions.Windows.Forms.ToolPanelViewType.None;
            this.crystalReportViewer.ViewZoom += 
                new ZoomEventHandler(crystalReportViewer_ViewZoom);
            this.crystalReportViewer.Load += new EventHandler(crystalReportViewer_Load);
            // 
            // focusPoint
            // 
            this.focusPoint.Location = new System.Drawing.Point(12, 12);
            this.focusPoint.Name = "focusPoint";
            this.focusPoint.Size = new System.Drawing.Size(75, 23);
            this.focusPoint.TabIndex = 0;
            this.focusPoint.TabStop = false;
            this.focusPoint.Text = "focusPoint";
            this.focusPoint.UseVisualStyleBackColor = true;
            this.focusPoint.Leave += new EventHandler(focusPoint_Leave);
            // 
            // ReportViewerForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(632, 453);
            this.Controls.Add(this.crystalReportViewer);
            this.Controls.Add(this.focusPoint);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "ReportViewerForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultBounds;
            this.Text = "Report Viewer";
            this.ResumeLayout(false);
        }

        private CrystalReportViewer crystalReportViewer;
        private System.Windows.Forms.Button focusPoint;
        #endregion
    }
}
