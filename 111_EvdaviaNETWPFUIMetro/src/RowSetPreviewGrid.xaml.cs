/*
 * Defines a grid control that shows account rows, each with a chart of accounts or company, an
 * account number and a description, taken from a RowSetPreviewData collection. Column headers are
 * localized at construction. Callers fill DataSource.RowSetPreviewItems, and each
 * RowSetPreviewItem raises PropertyChanged from its setters so bound cells update.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;

namespace Evdavia.NET.WPFUI.Metro
{
    /// <summary>
    /// Holds the preview rows; the constructor gives it an empty collection.
    /// </summary>
    public class RowSetPreviewData
    {
        public ObservableCollection<RowSetPreviewItem> RowSetPreviewItems { get; set; }

        public RowSetPreviewData()
        {
            this.RowSetPreviewItems = new ObservableCollection<RowSetPreviewItem>();
        }
    }
    public partial class RowSetPreviewGrid : UserControl
    {
        /// <summary>
        /// Reads the RowSetPreviewData from the DataGrid's own DataContext on each access. It is
        /// null until one is assigned, and the cast throws for any other type.
        /// </summary>
        public RowSetPreviewData DataSource
        {
            get
            {
                return (RowSetPreviewData)dgRowSetPreview.DataContext;
            }
        }

        public RowSetPreviewGrid()
        {
            InitializeComponent();

            // Headers are set once here from LangResource lookups.
            dgtcCOAorCompany.Header = LangResource.GetResValue("WPFUI_METRO_ROWSETPREVIEWGRID_COAORCOMPANY", "chart of accounts");
            dgtcAccountNumber.Header = LangResource.GetResValue("WPFUI_METRO_ROWSETPREVIEWGRID_ACCOUNTNUMBER", "account");
            dgtcAccountDescription.Header = LangResource.GetResValue("WPFUI_METRO_ROWSETPREVIEWGRID_ACCOUNTDESCRIPTION", "account description");
        }
    }

    /// <summary>
    /// Follows the same change-notification pattern as RowSetItem, without Id, Type or a type list.
    /// Each setter raises PropertyChanged even when the value is unchanged.
    /// </summary>
    public class RowSetPreviewItem : INotifyPropertyChanged
    {
        private bool _newItem;
        private string _AccountNumber;
        private string _description;
        private string _COAorCompany;
        
        public bool NewItem
        {
            get
            {
                return _newItem;
            }
            set
            {
                _newItem = value;
                NotifyPropertyChanged("NewItem");
            }
        }
        public string AccountNumber
        {
            get
            {
                return _AccountNumber;
            }
            set
            {
                _AccountNumber = value;
                NotifyPropertyChanged("AccountNumber");
            }
        }
        public string Description
        {
            get
            {
                return _description;
            }
            set
            {
                _description = value;
                NotifyPropertyChanged("Description");
            }
        }
        public string COAorCompany
        {
            get
            {
                return _COAorCompany;
            }
            set
            {
                _COAorCompany = value;
                NotifyPropertyChanged("COAorCompany");
            }
        }

        /// <summary>
        /// By default the item is marked as new and all text fields are "".
        /// </summary>
        public RowSetPreviewItem()
        {
            this.NewItem = true;
            this.AccountNumber = "";
            this.Description = "";
            this.COAorCompany = "";
        }
        public RowSetPreviewItem(bool newItem)
        {
            this.NewItem = newItem;
            this.AccountNumber = "";
            this.Description = "";
            this.COAorCompany = "";
        }
        /// <summary>
        /// The argument order differs from the field order: coaorcompany comes first and is stored
        /// in COAorCompany.
        /// </summary>
        public RowSetPreviewItem(string coaorcompany, string accountNumber, string description, bool newItem)
        {
            this.NewItem = newItem;
            this.AccountNumber = accountNumber;
            this.Description = description;
            this.COAorCompany = coaorcompany;
        }
        public event PropertyChangedEventHandler PropertyChanged;

        private void NotifyPropertyChanged(string PropertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(PropertyName));
            }
        }

    }
}
