// Stands in for the report engine's viewer control: a tool strip (print, export, zoom) over the
// report shown as text lines.
using System;
using System.Drawing;
using System.Drawing.Printing;
using System.Windows.Forms;
using CrystalDecisions.ReportAppServer.ClientDoc;
using CrystalDecisions.ReportAppServer.Controllers;

namespace CrystalDecisions.Windows.Forms
{
    public enum ToolPanelViewType { None = 0, GroupTree = 1 }

    public class ZoomEventArgs : EventArgs
    {
        public int NewZoomFactor { get; set; }
    }

    public delegate void ZoomEventHandler(object source, ZoomEventArgs e);

    public class CrystalReportViewer : UserControl
    {
        private readonly ToolStrip _toolStrip = new ToolStrip();
        private readonly ToolStripComboBox _zoom = new ToolStripComboBox { DropDownStyle = ComboBoxStyle.DropDownList, ToolTipText = "Zoom" };
        private readonly TextBox _page = new TextBox { Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Both, WordWrap = false, Dock = DockStyle.Fill, BackColor = Color.White };
        private object _reportSource;
        private int _zoomFactor = 100;

        public event ZoomEventHandler ViewZoom;

        public CrystalReportViewer()
        {
            var print = new ToolStripButton("Print") { ToolTipText = "Print Report" };
            print.Click += (s, e) => PrintReport();
            var export = new ToolStripButton("Export") { ToolTipText = "Export Report" };
            _zoom.Items.AddRange(new object[] { "50%", "75%", "100%", "150%", "200%" });
            _zoom.SelectedIndexChanged += (s, e) =>
            {
                Zoom(int.Parse(((string)_zoom.SelectedItem).TrimEnd('%')));
                ViewZoom?.Invoke(this, new ZoomEventArgs { NewZoomFactor = _zoomFactor });
            };
            _toolStrip.Items.AddRange(new ToolStripItem[] { print, export, _zoom });
            Controls.Add(_page);
            Controls.Add(_toolStrip);
        }

        public int ActiveViewIndex { get; set; }
        public bool ShowRefreshButton { get; set; }
        public bool ShowLogo { get; set; }
        public ToolPanelViewType ToolPanelView { get; set; }

        public object ReportSource
        {
            get { return _reportSource; }
            set { _reportSource = value; RefreshReport(); }
        }

        private ReportDesign Design { get { return (_reportSource as SubreportClientDocument)?.Design; } }

        public void Zoom(int zoomFactor)
        {
            _zoomFactor = zoomFactor;
            _page.Font = new Font(FontFamily.GenericMonospace, 9f * zoomFactor / 100f);
        }

        /// <summary>Reads the rows again and shows the report's lines.</summary>
        public void RefreshReport()
        {
            if (Design == null) { _page.Text = ""; return; }
            Design.Rows = null;
            try { _page.Lines = ReportRenderer.Lines(Design, 12).ToArray(); }
            catch (Exception e) { _page.Text = e.GetBaseException().Message; }
        }

        private void PrintReport()
        {
            if (Design == null) return;
            using (var dialog = new PrintDialog { UseEXDialog = true })
                if (dialog.ShowDialog(this) == DialogResult.OK)
                    ReportPrinter.Print(Design, dialog.PrinterSettings, dialog.PrinterSettings.DefaultPageSettings);
        }
    }
}
