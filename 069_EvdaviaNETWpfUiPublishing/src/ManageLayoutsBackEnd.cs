/*
 * Bindable back end for managing report layouts stored in an Excel workbook. SetWorkbook must be
 * called first, and after that each operation opens a fresh ReportManager over that workbook.
 * LoadLayouts refills Layouts with the sorted report names, and DeleteLayout reloads them
 * afterwards. CopyLayout saves the copy to the workbook without reloading, so callers see it only
 * after calling LoadLayouts.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using Evdavia.XLBI;
using Microsoft.Office.Interop.Excel;

namespace Evdavia.NET.WpfUi.Publishing
{
    public class ManageLayoutsBackEnd : INotifyPropertyChanged
    {
        #region Properties

        private Workbook _workbook;
        public ObservableCollection<LayoutsMeta> Layouts
        {
            get { return reportingTreesProperty; }
            set
            {
                // Replacing the collection raises PropertyChanged so bindings pick up the new
                // instance; LoadLayouts instead changes the existing one in place.
                reportingTreesProperty = value;
                this.NotifyPropertyChanged("Layouts");
            }
        }
        private ObservableCollection<LayoutsMeta> reportingTreesProperty = new ObservableCollection<LayoutsMeta>();

        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChanged(string info)
        {
            if (this.PropertyChanged != null)
                this.PropertyChanged(this, new PropertyChangedEventArgs(info));
        }

        #endregion

        #region Constructor

        public ManageLayoutsBackEnd()
        {
        }

        #endregion

        public void SetWorkbook(Workbook workbook)
        {
            this._workbook = workbook;
        }

        public void LoadLayouts()
        {
            var reportManager = new ReportManager(this._workbook);
            var layouts = reportManager.GetReportNameList();
            layouts.Sort();

            // Clearing and refilling the same collection keeps existing bindings attached and lets
            // them see each add.
            this.Layouts.Clear();

            foreach (string layout in layouts)
            {
                this.Layouts.Add(new LayoutsMeta(layout, ""));
            }
        }

        public void DeleteLayout(string reportToDelete)
        {
            var reportManager = new ReportManager(this._workbook);
            reportManager.DeleteReport(reportToDelete);

            this.LoadLayouts();
        }

        public void CopyLayout(string oldName, string newName)
        {
            var reportManager = new ReportManager(this._workbook);
            var copiedReport = reportManager.CopyReport(oldName, newName);
            copiedReport.SaveToWorkbook(this._workbook);
        }

        public bool LayoutNameExists(string name)
        {
            var reportManager = new ReportManager(this._workbook);
            return reportManager.DoesReportExist(name);
        }
    }
}
