/*
 * Code-behind for the product override grid. Each grid Load binds the BindListProductOverride list
 * of a ProductOverrides object. The save button stores the edits, refreshes the parent window's
 * available updates grid, reloads the overrides and checks the codes. Text edits cap an override
 * code at 100 characters and enable the save button, which is disabled again after every save
 * attempt. The parent passed to the constructor supplies the cursor and the availableUpdates grid,
 * so it must be a MainWindow. Hovering records the column header, hyperlinks open through the
 * shell, and the filter popup drops the blank filter choices.
 */
using DevExpress.Xpf.Grid;
using System;
using System.Diagnostics;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Input;
using System.Windows.Navigation;
using System.CodeDom.Compiler;
using System.Windows.Markup;
using PelvaNia.AT_AU.Util.Resources;
using PelvaNia.AT_AU.Util;

namespace PelvaNia.AT_AU.Console
{
    /// <summary>
    /// class for product overrides
    /// </summary>
    public partial class MSoverride
    {
        /// <summary>
        /// Registered under the public name ColumnHeaderName without metadata, so its default is
        /// null until the constructor sets an empty string.
        /// </summary>
        private static readonly DependencyProperty ColumnHeaderProperty =
            DependencyProperty.Register("ColumnHeaderName", typeof(string), typeof(MSoverride));

        /// <summary>
        /// obtaining all the codes
        /// </summary>
        ProductOverrides productoverrides;

        /// <summary>
        /// obtains patrernt information from xaml
        /// </summary>
        public MainWindow MyParent { get; set; }

        
        /// <summary>
        /// class for product overrides
        /// </summary>
        public MSoverride(object parent)
        {
            InitializeComponent();
            // The cast throws InvalidCastException if parent is not a MainWindow; the save handler
            // depends on this reference.
            MyParent = (MainWindow)parent;
            this.gridoverride.Loaded += new RoutedEventHandler(GridOverrideLoaded );
            ColumnHeaderName = string.Empty;
        }

        #region Dependency Propety


        /// <summary>
        /// DependencyProperty
        /// </summary>
        public string ColumnHeaderName
        {
            get { return (string)GetValue(ColumnHeaderProperty); }
            set { SetValue(ColumnHeaderProperty, value); }
        }  
        /// <summary>
        /// dependancy proeprty for product ids enabled or not
        /// </summary>
        public static readonly DependencyProperty ExpandedProperty = DependencyProperty.RegisterAttached("Expanded", typeof(bool), typeof(MSoverride), new PropertyMetadata(false));

        /// <summary>
        /// method to set if expanded
        /// </summary>
        public static void SetExpanded(DependencyObject element, bool value)
        {
            element.SetValue(ExpandedProperty, value);
        }

        /// <summary>
        /// method to check if expanded
        /// </summary>
        public static bool GetExpanded(DependencyObject element)
        {
            return (bool)element.GetValue(ExpandedProperty);
        }
        #endregion

        /// <summary>
        /// method to display message box
        /// </summary>
        static MessageBoxResult MyMessageBox(string messageid, MessageBoxButton button = MessageBoxButton.OK,
           MessageBoxImage image = MessageBoxImage.Asterisk)
        {
            // Both the message and the caption are localization keys; every box from this view
            // uses the same caption key.
            return DevExpress.Xpf.Core.DXMessageBox.Show(Localization.GetString(messageid),
                                                                 Localization.GetString("SageAdvisorUpdate"), button, image);
        }

        /// <summary>
        /// method to obtain all the overrides
        /// </summary>
        private void GridOverrideLoaded(object sender, RoutedEventArgs e)
        {
            // Constructed on the first Load only; later Loads unbind, refresh and call ReadMe so
            // the grid rebinds to freshly read data.
            if (productoverrides == null)
            {
                productoverrides = new ProductOverrides(true);
            }
            else
            {
                this.gridoverride.ItemsSource = null;
                this.gridoverride.RefreshData();

                productoverrides.ReadMe();

            }

            //Retrieves the active override code for the product.
            this.gridoverride.ItemsSource = productoverrides.BindListProductOverride;

            this.gridoverride.RefreshData();

        }

        /// <summary>
        /// method to save override chnages
        /// </summary>
        private void BtnSaveOverrrideClick(object sender, RoutedEventArgs e)
        {
            // The wait cursor is set on the parent window and restored on every path below,
            // including after an exception in the reload block.
            MyParent.Cursor = Cursors.Wait;
            if (productoverrides.StoreMe())
            {
                // result stays false if anything in the try throws. An exception therefore shows
                // its text first, then still leads to the second StoreMe and the override error
                // box.
                bool result = false;
                try
                {
                    // The available updates grid is refreshed right after storing, before the
                    // overrides are read again.
                    MyParent.availableUpdates.RefreshGrid();

                    this.gridoverride.ItemsSource = null;
                    this.gridoverride.RefreshData();

                    productoverrides.ReadMe();

                    result = productoverrides.ProductOverrideCodesOK();

                    this.gridoverride.ItemsSource = productoverrides.BindListProductOverride;

                    this.gridoverride.RefreshData();
                }
                catch (Exception ex)
                {
                    DevExpress.Xpf.Core.DXMessageBox.Show(ex.ToString(), Localization.GetString("SageAdvisorUpdate"),
                                     MessageBoxButton.OK, MessageBoxImage.Asterisk);
                }
                MyParent.Cursor = Cursors.Arrow;
                if (result)
                {
                    MyMessageBox("MsgSettingsSaved"); //Settings saved to disk
                }
                else
                {
                    // When the codes fail the check, the overrides just read back are stored again
                    // before the error box appears.
                    productoverrides.StoreMe();
                    MyMessageBox("OverrideCodeError");
                }
            }
            else
            {
                MyParent.Cursor = Cursors.Arrow;
                MyMessageBox("MsgSettingsFailed"); //Could not save settings to disk
            }


            // Runs whatever the outcome, so the button stays disabled until the next non-blank
            // edit.
            Saveoverrride.IsEnabled = false;
        }

        /// <summary>
        /// event trigger for text box change
        /// </summary>
        private void TextBox_TextChanged(object sender, TextChangedEventArgs e)
        {
            // Example: pasting 130 characters keeps the first 100 characters of the trimmed text
            // and shows the length warning. Assigning Text raises TextChanged again; that second
            // pass sees exactly 100 characters, so no second warning appears. Surrounding spaces
            // are removed from the box only when truncation rewrites it.
            string value = ((TextBox)sender).Text.Trim();

            if (!string.IsNullOrEmpty(value))
            {
                if (value.Length > 100)
                {
                    string txt = value.Trim();
                    txt = txt.Substring(0, 100);
                    MyMessageBox("MsgOverrideCodeLength", image: MessageBoxImage.Warning);
                    ((TextBox)sender).Text = txt;

                }

                // Any non-blank edit enables saving; clearing a box to blank leaves the button as
                // it was.
                Saveoverrride.IsEnabled = true;
            }
        }

        /// <summary>
        /// event trigger for data grid
        /// </summary>
        private void GridoverrideMouseMove(object sender, MouseEventArgs e)
        {

            GridColumn productgridcolum = this.gridoverride.View.GetColumnByMouseEventArgs(e) as DevExpress.Xpf.Grid.GridColumn;
            if (productgridcolum != null)
            {
                ColumnHeaderName = productgridcolum.Header.ToString();
            }

        }

        private void Hyperlink_RequestNavigate(object sender, RequestNavigateEventArgs e)
        {
            // An empty URI string opens the localized default link instead.
            if (!string.IsNullOrEmpty(e.Uri.ToString()))
            {
                Process.Start(e.Uri.ToString());
            }
            else
            {
                Process.Start(Localization.GetString("SageBusinessCare_LinkDefault"));
                
            }
        }

        private void tableView1_ShowFilterPopup(object sender, DevExpress.Xpf.Grid.FilterPopupEventArgs e)
        {


            System.Collections.Generic.List<object> list = new System.Collections.Generic.List<object>();
            foreach (object item in e.ComboBoxEdit.ItemsSource)
            {
                DevExpress.Xpf.Grid.CustomComboBoxItem ccbItem = item as DevExpress.Xpf.Grid.CustomComboBoxItem;
                if (ccbItem == null)
                {
                    list.Add(item);
                    continue;
                }

                // Only the blank and non-blank entries are removed; unlike the history view, no
                // values are reformatted.
                if (ccbItem.DisplayValue.ToString() != "(Blanks)" && ccbItem.DisplayValue.ToString() != "(Non blanks)")
                {
                    list.Add(ccbItem);
                }
                else
                {
                    continue;
                }
            }
            e.ComboBoxEdit.ItemsSource = list;


            
        }
    }

   
}
