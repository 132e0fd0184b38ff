/*
 * User control that lists distribution directives and passes each button action on to its host.
 * The list is bound through LayoutRoot's data context, a ManageDistDirectivesBackEnd that the
 * constructor loads from the distribution path. The Add, Edit, Delete and Rename buttons only
 * raise public events, so the host does the work and reads SelectedDirective to know which item is
 * meant. The host also sets the button look and enabled state from outside.
 */
using Microsoft.Win32;
using Microsoft.Office.Interop.Excel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Media;
using System;
using System.Windows.Input;

namespace Evdavia.NET.WpfUi.Publishing
{
    /// <summary>
    /// Interaction logic for ManageDistDirectives.xaml
    /// </summary>
    public partial class ucManageDistDirectives : UserControl
    {
        #region EVENTS
        /// <summary>
        /// Each event forwards the original sender and arguments, and the host does the actual add,
        /// edit, delete or rename. A double-click on the list raises EditClick with this control as
        /// sender instead of a button.
        /// </summary>
        public event EventHandler AddClick;
        public event EventHandler EditClick;
        public event EventHandler DeleteClick;
        public event EventHandler RenameClick;
        #endregion

        private Workbook _workbook;
        private string _distPath;
        /// <summary>
        /// Null when nothing is selected; the cast fails if the list holds an item that is not a
        /// DistMeta.
        /// </summary>
        public DistMeta SelectedDirective
        {
            get
            {
                return (DistMeta)lstTrees.SelectedItem;
            }
        }

        /// <summary>
        /// Because of the as cast, this is null when the data context is not a
        /// ManageDistDirectivesBackEnd. The constructor dereferences it, so the XAML must supply
        /// that object by the time InitializeComponent returns.
        /// </summary>
        public ManageDistDirectivesBackEnd DataSource
        {
            get
            {
                return this.LayoutRoot.DataContext as ManageDistDirectivesBackEnd;
            }
        }

        #region CONSTRUCTORS
        public ucManageDistDirectives(Workbook workbook, string distributionPath)
        {
            InitializeComponent();
            _workbook = workbook;
            _distPath = distributionPath;

            // Must come after InitializeComponent, which creates LayoutRoot and its data context.
            DataSource.LoadDirectives(_distPath);

            btnAdd.Click += new RoutedEventHandler(btnAdd_Click);
            btnDelete.Click += new RoutedEventHandler(btnDelete_Click);
            btnEdit.Click += new RoutedEventHandler(btnEdit_Click);
            btnRename.Click += new RoutedEventHandler(btnRename_Click);
            this.Loaded+=new RoutedEventHandler(ucManageDistDirectives_Loaded);

            this.lblManageInstructions.Text = LangResource.GetResValue("PUBLISHUI_MANAGEINSTRUCT_HEADING", "Manage Distribution Instructions");

            this.btnAdd.Content = LangResource.GetResValue("PUBLISHUI_MANAGEINSTRUCT_ADDBUTTON", "Add...");
            this.btnEdit.Content = LangResource.GetResValue("PUBLISHUI_MANAGEINSTRUCT_EDITBUTTON", "Edit...");
            this.btnDelete.Content = LangResource.GetResValue("PUBLISHUI_MANAGEINSTRUCT_DELETEBUTTON", "Delete...");
            this.btnRename.Content = LangResource.GetResValue("PUBLISHUI_MANAGEINSTRUCT_RENAMEBUTTON", "Rename...");
        }
        #endregion

        /// <summary>
        /// Acts only when an item is selected. The wait cursor covers the synchronous EditClick
        /// handlers and is set back to the arrow afterwards, which does not happen if a handler
        /// throws.
        /// </summary>
        private void lstTrees_ItemMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            if (lstTrees.SelectedIndex >= 0)
            {
                this.Cursor = System.Windows.Input.Cursors.Wait;
                btnEdit_Click(this, e);
                this.Cursor = System.Windows.Input.Cursors.Arrow;
            }
        }
        void ucManageDistDirectives_Loaded(object sender, RoutedEventArgs e)
        {
            setFocusToList();
        }

        /// <summary>
        /// Selects the first item and moves keyboard focus to the list. It runs on Loaded and is
        /// public, so the host can call it as well.
        /// </summary>
        public void setFocusToList()
        {
            lstTrees.SelectedIndex = 0;
            this.lstTrees.Focus();
        }

        private void btnEdit_Click(object sender, RoutedEventArgs e)
        {
            if (EditClick != null)
                EditClick(sender, e);
        }

        private void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            if (DeleteClick != null)
                DeleteClick(sender, e);
        }

        private void btnAdd_Click(object sender, RoutedEventArgs e)
        {
            if (AddClick != null)
                AddClick(sender, e);
        }

        /// <summary>
        /// Applies the brush to all four buttons, then sets the template through the overload
        /// below.
        /// </summary>
        public void SetButtonTemplates(ControlTemplate template, Brush foreground)
        {
            this.btnAdd.Foreground = foreground;
            this.btnEdit.Foreground = foreground;
            this.btnDelete.Foreground = foreground;
            this.btnRename.Foreground = foreground;
            SetButtonTemplates(template);
        }

        /// <summary>
        /// Add is left untouched; only the actions that need a selected directive are switched.
        /// </summary>
        public void SetButtonEnabledDisabled(bool enabled)
        {
            this.btnEdit.IsEnabled = enabled;
            this.btnDelete.IsEnabled = enabled;
            this.btnRename.IsEnabled = enabled;
        }

        public void SetButtonTemplates(ControlTemplate template)
        {
            this.btnAdd.Template = template;
            this.btnEdit.Template = template;
            this.btnDelete.Template = template;
            this.btnRename.Template = template;
        }

        private void btnRename_Click(object sender, RoutedEventArgs e)
        {
            if (RenameClick != null)
                RenameClick(sender, e);
        }

        /// <summary>
        /// Any selection change, including one that clears the selection, enables Rename. Edit and
        /// Delete change only through SetButtonEnabledDisabled.
        /// </summary>
        private void lstTrees_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            btnRename.IsEnabled = true;
        }

        private void btnEdit_Click_1(object sender, RoutedEventArgs e)
        {

        }
    }
}
