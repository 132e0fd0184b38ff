/*
 * Hosts a Crystal Reports viewer and reports two things back to its caller through ViewerZoom and
 * ViewerPrinted: the last zoom factor picked and whether a print button was clicked. When the
 * viewer loads, its toolstrip is rewired. Print buttons get an extra click handler, and the export
 * button is swapped for a look-alike that opens ExportMainForm for the assigned Report. The
 * focusPoint button, which has no tab stop, takes focus at load and gets it back once when it
 * first loses it.
 */
using System;
using System.Windows.Forms;
using CrystalDecisions.Windows.Forms;

namespace RenteTo.Reporting
{
    partial class ReportViewerForm : Form
    {
        /// <summary>
        /// True from viewer load until focusPoint first loses focus.
        /// </summary>
        private bool _firstLeft;

        /// <summary>
        /// Keeps its default of 0 until the user changes the zoom.
        /// </summary>
        public int ViewerZoom { get; set; }

        /// <summary>
        /// Set only by a print button click and never cleared here.
        /// </summary>
        public bool ViewerPrinted { get; set; }

        public ReportViewerForm()
        {
            InitializeComponent();
        }

        public CrystalReportViewer ReportViewerControl
        {
            get { return crystalReportViewer; }
        }

        /// <summary>
        /// Handed to ExportMainForm by the replacement export button.
        /// </summary>
        public Report Report { get; set; }

        private void crystalReportViewer_ViewZoom(object source, 
            ZoomEventArgs e)
        {
            ViewerZoom = e.NewZoomFactor;
        }

        private void crystalReportViewer_PrintClicked(object sender, 
            EventArgs e)
        {
            ViewerPrinted = true;
        }

        private void crystalReportViewer_Load(object sender, EventArgs e)
        {
            HookToolstripButtons();
            
            _firstLeft = true;

            focusPoint.Select();
        }

        private void HookToolstripButtons()
        {
            // Need to get a reference to the toolstrip and search for the
            // print button.
            foreach (object control in crystalReportViewer.Controls)
            {
                ToolStrip toolStrip = control as ToolStrip;
                
                if (toolStrip != null)
                {
                    // Buttons are matched by tooltip prefix, ignoring case; every print match gets
                    // the handler added alongside its own, while for export the last match wins.
                    int exportItemIndex = -1;
                    ToolStripButton exportItem = null;
                    
                    for (int i = 0; i < toolStrip.Items.Count; i++)
                    {
                        ToolStripButton T = toolStrip.Items[i] as ToolStripButton;
                        
                        if (T != null)
                        {
                            if (T.ToolTipText.StartsWith("Print", 
                                StringComparison.OrdinalIgnoreCase))
                            {
                                toolStrip.Items[i].Click += 
                                    new EventHandler(crystalReportViewer_PrintClicked);
                            }

                            // Search for export button
                            if (T.ToolTipText.StartsWith("Export", 
                                StringComparison.OrdinalIgnoreCase))
                            {
                                exportItem = T;
                                exportItemIndex = i;
                            }
                        }
                    }

                    if (exportItemIndex != -1)
                    {
                        ToolStripButton newExportButton = new 
                            ToolStripButton(exportItem.Image);
                        newExportButton.ImageScaling = exportItem.ImageScaling;
                        newExportButton.ToolTipText = exportItem.ToolTipText;
                        newExportButton.Click += new EventHandler(exportButton_Click);

                        // The original export button and its built-in handler are dropped;
                        // inserting at the same index keeps the replacement in the same place on
                        // the toolstrip.
                        toolStrip.Items.RemoveAt(exportItemIndex);
                        toolStrip.Items.Insert(exportItemIndex, newExportButton);
                    }
                }
            }
        }

        private void exportButton_Click(object sender, EventArgs e)
        {
            // ShowDialog opens the export form modally, so this call returns only after it closes.
            new ExportMainForm {FromPreview = true,Report = Report}.ShowDialog();
        }

        private void focusPoint_Leave(object sender, EventArgs e)
        {
            // Due to a bug in .NET if a MDI form is loaded maximized the first left
            // will cause a hard crash.  Only take focus away the first time.
            if (_firstLeft)
            {
                focusPoint.Select();
            }

            _firstLeft = false;
        }
    }
}
