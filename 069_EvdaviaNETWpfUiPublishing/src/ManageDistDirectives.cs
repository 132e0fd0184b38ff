/*
 * Builds a bindable list of report trees for a WPF view. TreeMeta pairs a display name with a tree
 * path. ManageTreesBackEnd fills its observable ReportingTrees collection from a
 * ReportTreeManager, which it creates either from a path or from an Excel workbook.
 */
using System.ComponentModel;
using System.Collections.ObjectModel;
using System;

namespace Evdavia.NET.WpfUi.Publishing
{
    public class TreeMeta
    {
        public string Name { get; set; }
        public string TreePath { get; set; }

        public TreeMeta(string name, string treepath)
        {
            Name = name;
            TreePath = treepath;
        }
    }

    /// <summary>
    /// Serves as a data context. Replacing ReportingTrees raises PropertyChanged, while adding or
    /// removing items is reported by the ObservableCollection itself.
    /// </summary>
    public class ManageTreesBackEnd : INotifyPropertyChanged
    {
        #region INotifyPropertyChanged
        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChanged(String info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }
        #endregion
        #region OBSERVABLECOLLECTIONS
        public ObservableCollection<TreeMeta> ReportingTrees
        {
            get
            {
                return reportingTreesProperty;
            }
            set
            {
                reportingTreesProperty = value;
                NotifyPropertyChanged("ReportingTrees");
            }
        }
        private ObservableCollection<TreeMeta> reportingTreesProperty = new ObservableCollection<TreeMeta>();
        #endregion


        public ManageTreesBackEnd()
        {

        }

        /// <summary>
        /// Uses the path when it is neither null nor empty, otherwise the workbook. Names and paths
        /// come from two separate calls and are paired by position, so entry i of GetTreeList must
        /// match entry i of TreeList and must exist for every path. New entries are appended
        /// without clearing the collection first, so calling this twice lists each tree twice.
        /// </summary>
        public void LoadTrees(Microsoft.Office.Interop.Excel.Workbook workbook, string treePath)
        {
            Evdavia.NET.ReportTreeInterfaces.ReportTreeManager rtManager = null;
            if (treePath != null && treePath != "")
                rtManager = new Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(treePath);
            else
                rtManager = new Evdavia.NET.ReportTreeInterfaces.ReportTreeManager(workbook);

            string[] treeNames = rtManager.GetTreeList();

            String[] paths = rtManager.TreeList();
            int i = 0;
            foreach (String ss in paths)
            {
                string name = treeNames[i];
                ReportingTrees.Add(new TreeMeta(name, ss));
                i++;
            }

            rtManager = null;

        }
    }
}
