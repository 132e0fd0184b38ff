/*
 * Holds the culture, tenant, credentials, row-masking flag and session variables that the report
 * dialog reads, and forwards the dialog's choice to callers. Show opens the dialog modally with
 * this object as its Parent. The dialog calls RaiseReportSelectedEvent when the user runs a
 * report, which passes the report ID to ReportSelected subscribers. Settings must be assigned
 * before Show, because the dialog reads them while it loads.
 */
using System.Collections.Generic;
using System.Windows.Forms;

namespace Evdavia.NET.WinUI
{
    /// <summary>
    /// Receives the numeric ID of the report the user chose to run.
    /// </summary>
    public delegate void ReportSelectedEventHandler(long reportId);

    public class ReportViewer
    {
        public event ReportSelectedEventHandler ReportSelected;

        public string CultureCode { get; set; }
        public string TenantCode { get; set; }
        public string SystemUser { get; set; }
        public string SystemUserPassword { get; set; }

        /// <summary>
        /// Keyed by variable name; stays null until AddSessionVariable runs or the property is set.
        /// </summary>
        private Dictionary<string, Evdavia.NET.Integration.Interfaces.ISessionVariable> _SessionVariables;

        public Dictionary<string, Evdavia.NET.Integration.Interfaces.ISessionVariable> SessionVariables
        {
            get => _SessionVariables;
            set => _SessionVariables = value;
        }

        public bool RowMaskingApplied { get; set; }

        /// <summary>
        /// Creates the dictionary on first use. A name already present is removed and added again,
        /// so the last value given for a name wins instead of Add throwing on a duplicate key.
        /// </summary>
        public void AddSessionVariable(string Name, string Value)
        {
            if (this.SessionVariables == null)
            {
                this.SessionVariables = new Dictionary<string, Evdavia.NET.Integration.Interfaces.ISessionVariable>();
            }

            var sessionVar = new NET.Integration.Interfaces.SessionVariable(Name, Value);
            if (this.SessionVariables.ContainsKey(Name))
            {
                this.SessionVariables.Remove(Name);
                this.SessionVariables.Add(Name, sessionVar);
            }
            else
            {
                this.SessionVariables.Add(Name, sessionVar);
            }
        }

        /// <summary>
        /// ShowDialog blocks until the form is hidden or closed, and ReportSelected may fire once
        /// per Run during that time. The form is disposed before Show returns.
        /// </summary>
        public void Show()
        {
            var objFrmReportViewer = new frmReportViewer();
            objFrmReportViewer.Parent = this;
            objFrmReportViewer.StartPosition = FormStartPosition.CenterScreen;
            objFrmReportViewer.ShowDialog();
            objFrmReportViewer.Dispose();
        }

        internal void RaiseReportSelectedEvent(long lngRptId)
        {
            ReportSelected?.Invoke(lngRptId);
        }
    }
}
