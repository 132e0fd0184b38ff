/*
 * Code-behind for a history grid. On each grid Load it binds the rows of a HistoryStorage,
 * creating the storage on the first load and calling its ReadMe on later loads. Mouse movement
 * over the grid stores the header of the column under the pointer in the ColumnHeaderName
 * dependency property. The filter popup handler rewrites the grid's own filter drop-down list
 * before it is shown: it drops the blank filter choices and reformats time stamp and download
 * result entries.
 */
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;

using DevExpress.Xpf.Grid;
using NLog;

using System;
using System.Collections.Generic;
using System.Windows;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// class history
    /// </summary>
    public partial class History
    {
        /// <summary>
        /// Shared by all instances; the filter popup handler writes each entry it examines at Trace
        /// level.
        /// </summary>
        static readonly Logger logger = LogManager.GetCurrentClassLogger();
        HistoryStorage historystorage;


        /// <summary>
        /// default constructor for history
        /// </summary>
        public History()
        {
            InitializeComponent();
            this.gridHistory.Loaded += GridHistory_Loaded;
            ColumnHeaderName = string.Empty;
        }

        #region DepedancyProperty
        /// <summary>
        /// DependencyProperty 
        /// </summary>
        public string ColumnHeaderName
        {
            get { return (string)GetValue(columnHeaderProperty); }
            set { SetValue(columnHeaderProperty, value); }
        }
        private static readonly DependencyProperty columnHeaderProperty =
            DependencyProperty.Register("ColumnHeaderName", typeof(string), typeof(History));
        #endregion

        /// <summary>
        /// actions to be taken when history is loaded
        /// </summary>
        private void GridHistory_Loaded(object sender, RoutedEventArgs e)
        {
            // The storage is kept between Loaded events, which can fire more than once; only the
            // first load constructs it.
            if (historystorage == null)
            {
                historystorage = new HistoryStorage();
            }
            else
            {
                // Unbinding and refreshing before ReadMe keeps the grid off the list while it is
                // reloaded; HistoryList is then read again and rebound below.
                this.gridHistory.ItemsSource = null;
                this.gridHistory.RefreshData();
                historystorage.ReadMe();
            }

            this.gridHistory.ItemsSource = historystorage.HistoryList;
            this.gridHistory.RefreshData();

        }

        /// <summary>
        /// event trigger when mouse move
        /// </summary>
        private void GridHistory_MouseMove(object sender, System.Windows.Input.MouseEventArgs e)
        {
            GridColumn gridHistoryColoumn = this.gridHistory.View.GetColumnByMouseEventArgs(e) as GridColumn;
            if (gridHistoryColoumn != null)
            {
                // Holds the last column hovered; nothing here clears it when the pointer leaves a
                // column.
                ColumnHeaderName = gridHistoryColoumn.Header.ToString();
            }

        }

        /// <summary>
        /// This mehod show the column data on show filter popup event
        /// </summary>
        private void tableView1_ShowFilterPopup(object sender, DevExpress.Xpf.Grid.FilterPopupEventArgs e)
        {
            // Builds a replacement list in source order, so the popup keeps the grid's ordering.
            List<object> list = new List<object>();
            foreach (object item in e.ComboBoxEdit.ItemsSource)
            {
                CustomComboBoxItem ccbItem = item as CustomComboBoxItem;
                if (ccbItem != null)
                {
                    logger.Trace("History Filter Popup Loader : DisplayValue={0}, EditValue={1}",
                       ccbItem.DisplayValue.ToString(), Convert.ToString(ccbItem.EditValue));

                    // Blank and non-blank choices are removed entirely; the All entry is copied
                    // unchanged and skips the field-specific handling.
                    if (ccbItem.DisplayValue.ToString() == "(Blanks)" || ccbItem.DisplayValue.ToString() == "(Non blanks)")
                    {
                        continue;
                    }
                    if (ccbItem.DisplayValue.ToString() == "(All)")
                    {
                        list.Add(ccbItem);
                        continue;
                    }
                    string fieldName = e.Column.FieldName;

                    switch (fieldName)
                    {
                        case "TimeStamp":
                            DateTime dateTime;
                            // Entries whose display text does not parse as a date are dropped.
                            // Parsed entries show only the short date in the current culture and
                            // keep the original EditValue, so picking one still filters on the
                            // stored value. Entries from the same day therefore appear with
                            // identical text.
                            if (!DateTime.TryParse(ccbItem.DisplayValue.ToString(), out dateTime))
                            {
                                continue;
                            }
                            list.Add(new CustomComboBoxItem
                            {
                                DisplayValue = string.Format("{0:d}", dateTime),
                                EditValue = ccbItem.EditValue
                            });
                            break;
                        case "DownloadComplete":
                            // The raw boolean edit value is shown as localized text; see
                            // DisplayDownloadComplete.
                            string value = DisplayDownloadComplete(ccbItem.EditValue);
                            list.Add(new CustomComboBoxItem
                            {
                                DisplayValue = value,
                                EditValue = ccbItem.EditValue
                            });
                            break;
                        default:
                            list.Add(ccbItem);
                            break;
                    }
                }
                else
                {
                    // Items that are not CustomComboBoxItem pass through untouched.
                    list.Add(item);
                }

            }
            e.ComboBoxEdit.ItemsSource = list;
        }

        /// <summary>
        /// This method used to Update the Download Comolpete update results
        /// </summary>
        private string DisplayDownloadComplete(object value)
        {
            // Null maps to not applicable and true maps to success. For false, or any non-bool
            // value whose cast throws and is swallowed, status stays false and maps to failure.
            bool status = false;

            if (value == null)
                return Localization.GetString("rowStatusNotApplicable");

            try
            {
                status = (bool)value;
            }
            catch { }

            if (status)
                return Localization.GetString("rowStatusSuccess");

            return Localization.GetString("rowStatusFailure");
        }
    }
}
