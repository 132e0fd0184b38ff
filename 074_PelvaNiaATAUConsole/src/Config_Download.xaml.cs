/*
 * Edits download settings: the default download directory, a global download action, and a
 * per-product action shown in a DevExpress grid. Each settings save builds a new
 * SAU_Environment(true), writes one setting into it and calls StoreMe. Product actions live in a
 * ProductActions instance bound to the grid; its StoreMe writes them and its ReadMe reloads them.
 * Edits made in the grid or the folder dialog stay in memory until a save button is pressed.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Media.Animation;
using DevExpress.Xpf.Core;
using DevExpress.Xpf.Grid;
using PelvaNia.AT_AU.Util;
using PelvaNia.AT_AU.Util.Resources;

namespace PelvaNia.AT_AU.Console
{
    public partial class Config_Download : UserControl
    {
        /// <summary>
        /// Holds the header text of the grid column under the mouse. It is registered with no
        /// metadata, so it is null until the constructor clears it.
        /// </summary>
        private static DependencyProperty columnheaderproperty = DependencyProperty.Register(nameof(ColumnHeaderName), typeof(string), typeof(Config_Download)
        ,null);
        public string ColumnHeaderName
        {
            get
            {
                return (string)this.GetValue(columnheaderproperty);
            }
            set
            {
                this.SetValue(columnheaderproperty,value);
            }
        }


        /// <summary>
        /// Set together with TextDownloadLocation each time code writes the text box, starting from
        /// the stored directory.
        /// </summary>
        private string masterdownloaddir = string.Empty;
        Config_Download_GlobalActionList globalActionList = null;
        ProductActions productactions = null;

        public Config_Download()
        {            
            InitializeComponent();

            SAU_Environment env = new SAU_Environment(true);
            TextDownloadLocation.Text = masterdownloaddir = env.download.directory;
            productactions = new ProductActions(true);

            globalActionList = new Config_Download_GlobalActionList();
            comboGlobalSettings.ItemsSource = globalActionList;
            comboGlobalSettings.DisplayMember = "ActionName";
            comboGlobalSettings.ValueMember = "DownloadActions";
            // Selects the entry whose action matches the stored global action.
            comboGlobalSettings.SelectedIndex = GetIndexFromGlobalActionList(env.download.actions);

            LoadAvailProducts();
            ColumnHeaderName = string.Empty;
        }


        /// <summary>Shows each inventoried product with its download action.</summary>
        private void LoadAvailProducts()
        {
            gridProduct.ItemsSource = productactions.BindListProductAction;
            RefreshMyData();
        }

        public void RefreshMyData()
        {
            // DoEvents lets the grid repaint now instead of after the handler returns.
            gridProduct.RefreshData();
            Util.DispatcherHelper.DoEvents();
        }

        private static MessageBoxResult MyMessageBox(string messageid)
        {
            return DXMessageBox.Show(
                Localization.GetString(messageid),
                Localization.GetString("SageAdvisorUpdate"),
                MessageBoxButton.OK,
                MessageBoxImage.Information);
        }

        private int GetIndexFromGlobalActionList(SAU_Download.dnActions downloadaction)
        {
            // Entries are matched by the integer value of the action; when none matches, index 3
            // is selected.
            for (int i = 0; i < globalActionList.Count; i++)
            {
                if ((int)globalActionList[i].DownloadActions == (int)downloadaction)
                    return i;
            }

            return 3;
        }

        private void ButClickResetToGlobal(object sender, RoutedEventArgs e)
        {
            // Changes only the bound objects in memory; nothing is stored until the save button is
            // used.
            foreach (ProductAction prodaction in productactions.BindListProductAction)
                prodaction.Action = SAU_Download.dnActions.Default; // set all actions to Default

            RefreshMyData();
        }
        private void ButClickUndoDownLoadActions(object sender, RoutedEventArgs e)
        {
            // Reloads the stored product actions, dropping unsaved edits, then rebinds the grid to
            // the reloaded list.
            productactions.ReadMe();
            LoadAvailProducts();
        }
        private void ButClickBrowseFolders(object sender, RoutedEventArgs e)
        {
            using (var fbd = new System.Windows.Forms.FolderBrowserDialog())
            {
                // The dialog opens at the current path. Only OK updates the text box and field,
                // and the new directory is not stored until BtnSaveDownloadLocation runs.
                fbd.SelectedPath = TextDownloadLocation.Text;
                fbd.Description = "Select the directory that you want to use as the default.";
                System.Windows.Forms.DialogResult result = fbd.ShowDialog();

                if (result == System.Windows.Forms.DialogResult.OK)
                {
                    TextDownloadLocation.Text = masterdownloaddir = fbd.SelectedPath;
                }
            }
        }
        private void ButSaveDownLoadAction(object sender, RoutedEventArgs e)
        {
            // && short-circuits: if the global action fails to store, the product actions are not
            // stored either, and the failure message is shown.
            if (SaveGlobalDownloadActions() && SaveDownLoadActions())
                MyMessageBox("MsgSettingsSaved");
            else
                MyMessageBox("MsgSettingsFailed");
        }
        private bool SaveDownLoadActions()
        {
            return productactions.StoreMe();
        }
        private bool SaveGlobalDownloadActions()
        {
            // A new environment object is built for each save, and only its download action is
            // changed before StoreMe.
            SAU_Environment env = new SAU_Environment(true);
            // Throws when nothing is selected in the combo, because SelectedItem is then
            // null.
            Config_Download_Action newaction =(Config_Download_Action)comboGlobalSettings.SelectedItem;
             env.download.actions = (SAU_Download.dnActions)newaction.DownloadActions;
            return env.StoreMe();
        }

        private void GridProduct_MouseMove(object sender, MouseEventArgs e)
        {
            if (gridProduct.View.GetColumnByMouseEventArgs(e) is GridColumn column)
                ColumnHeaderName = column.Header.ToString();
        }

        private void BtnSaveDownloadLocation(object sender, RoutedEventArgs e)
        {
            SAU_Environment env = new SAU_Environment(true);
            env.download.directory = TextDownloadLocation.Text;
            // Reads the directory back from env, so the text box and field show the value as env
            // holds it after the assignment.
            TextDownloadLocation.Text = masterdownloaddir = env.download.directory;
            if (env.StoreMe())
                MyMessageBox("MsgSettingsSaved");
            else
                MyMessageBox("MsgSettingsFailed");
        }

        private void tableView1_ShowFilterPopup(object sender, FilterPopupEventArgs e)
        {
            // Rebuilds the filter dropdown without the "(Blanks)" and "(Non blanks)" entries,
            // matched by exact display text. Items that are not CustomComboBoxItem are kept
            // unchanged.
            List<object> items = new List<object>();
            foreach (object item in e.ComboBoxEdit.ItemsSource)
            {
                CustomComboBoxItem customItem = item as CustomComboBoxItem;
                if (customItem == null)
                    items.Add(item);
                else if (customItem.DisplayValue.ToString() != "(Blanks)" && customItem.DisplayValue.ToString() != "(Non blanks)")
                    items.Add(customItem);
            }

            e.ComboBoxEdit.ItemsSource = items;
        }
    }
}
