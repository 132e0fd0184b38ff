/*
 * User control that lists reporting trees from the back end bound to LayoutRoot, which the
 * constructor loads from the workbook and distribution path. The Add, Edit, Delete, Rename and
 * Copy buttons do no work themselves: each click is re-raised as a public event for the host,
 * which reads the chosen row through SelectedReportingTree. On load the first row is selected and
 * focused, and a double-click on a selected row takes the same path as Edit.
 */
using Microsoft.Office.Interop.Excel;
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using Evdavia.NET.Publishing;

namespace Evdavia.NET.WpfUi.Publishing
{
    /// <summary>
    /// Interaction logic for ucManageTrees.xaml
    /// </summary>
    public partial class ucManageTrees : UserControl
    {
        /// <summary>
        /// Constructor arguments, kept for the life of the control.
        /// </summary>
        private Workbook _workbook;
        private string _distPath;

        // Create events.
        public event EventHandler AddClick;
        public event EventHandler EditClick;
        public event EventHandler DeleteClick;
        public event EventHandler RenameClick;
        public event EventHandler DuplicateClick;

        // Public accessors.
        public TreeMeta SelectedReportingTree
        {
            // Null when no row is selected; an item of another type would make the cast throw.
            get { return (TreeMeta)lstTrees.SelectedItem; }
            set { lstTrees.SelectedItem = value; }
        }

        public ManageTreesBackEnd DataSource
        {
            get
            {
                // Null when LayoutRoot's DataContext is not a ManageTreesBackEnd.
                return this.LayoutRoot.DataContext as ManageTreesBackEnd;
            }
        }

        public ucManageTrees(Microsoft.Office.Interop.Excel.Workbook workbook, string distributionPath)
        {
            this.InitializeComponent();
            _workbook = workbook;
            _distPath = distributionPath;
            // Must follow InitializeComponent, which assigns LayoutRoot; if the DataContext is not
            // a ManageTreesBackEnd, DataSource is null and this call throws.
            this.DataSource.LoadTrees(workbook, _distPath);

            // Hook-up the events.
            this.btnAdd.Click += new RoutedEventHandler(btnAdd_Click);
            this.btnDelete.Click += new RoutedEventHandler(btnDelete_Click);
            this.btnEdit.Click += new RoutedEventHandler(btnEdit_Click);
            this.btnRename.Click += new RoutedEventHandler(btnRename_Click);
            this.btnDuplicate.Click += new RoutedEventHandler(btnDuplicate_Click);
            this.Loaded += new RoutedEventHandler(ucManageTrees_Loaded);

            // Load the language template descriptions.
            this.lblHeader.Text = LangResource.GetResValue("PUBLISHUI_MANAGETREES_HEADING", "Manage Reporting Trees");
            // Each caption is looked up by resource key, with the second argument as the English
            // default.
            this.btnAdd.Content = LangResource.GetResValue("PUBLISHUI_MANAGETREES_ADDBUTTON", "Add...");
            this.btnEdit.Content = LangResource.GetResValue("PUBLISHUI_MANAGETREES_EDITBUTTON", "Edit...");
            this.btnDelete.Content = LangResource.GetResValue("PUBLISHUI_MANAGETREES_DELETEBUTTON", "Delete...");
            this.btnRename.Content = LangResource.GetResValue("PUBLISHUI_MANAGETREES_RENAMEBUTTON", "Rename...");
            this.btnDuplicate.Content = LangResource.GetResValue("PUBLISHUI_MANAGETREES_COPYBUTTON", "Copy...");
        }

        private void lstTrees_ItemMouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            // Acts only when some row is selected.
            if(this.lstTrees.SelectedIndex >= 0)
            {
                // The wait cursor spans the EditClick handlers, which run synchronously inside
                // btnEdit_Click; the control itself is passed as sender instead of the Edit
                // button.
                this.Cursor = Cursors.Wait;
                this.btnEdit_Click(this, e);
                this.Cursor = Cursors.Arrow;
            }
        }

        void ucManageTrees_Loaded(object sender, RoutedEventArgs e)
        {
            this.setFocusToList();
        }

        public void setFocusToList()
        {
            // Selecting the first row gives SelectedReportingTree a value as soon as the control
            // loads.
            this.lstTrees.SelectedIndex = 0;
            this.lstTrees.Focus();
        }

        #region Button Events.
        /// <summary>
        /// Each button handler re-raises its click as the matching public event with the same
        /// sender and arguments, and does nothing when no handler is attached.
        /// </summary>
        void btnDuplicate_Click(object sender, RoutedEventArgs e)
        {
            if(this.DuplicateClick != null)
                this.DuplicateClick(sender, e);
        }

        void btnRename_Click(object sender, RoutedEventArgs e)
        {
            if(this.RenameClick != null)
                this.RenameClick(sender, e);
        }

        void btnEdit_Click(object sender, RoutedEventArgs e)
        {
            if(this.EditClick != null)
                this.EditClick(sender, e);
        }

        void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            if(this.DeleteClick != null)
                this.DeleteClick(sender, e);
        }

        void btnAdd_Click(object sender, RoutedEventArgs e)
        {
            if(this.AddClick != null)
                this.AddClick(sender, e);
        }

        /// <summary>
        /// Sets up different templates for the buttons in this form.
        /// </summary>
        public void SetButtonTemplates(System.Windows.Controls.ControlTemplate template, Brush foreground)
        {
            // Only the foreground is set here; the shared template is applied by the one-argument
            // overload.
            this.btnAdd.Foreground = foreground;
            this.btnEdit.Foreground = foreground;
            this.btnDelete.Foreground = foreground;
            this.btnRename.Foreground = foreground;
            this.btnDuplicate.Foreground = foreground;

            this.SetButtonTemplates(template);
        }

        /// <summary>
        /// Sets up the templates for the buttons in this screen.
        /// </summary>
        public void SetButtonTemplates(System.Windows.Controls.ControlTemplate template)
        {
            this.btnAdd.Template = template;
            this.btnEdit.Template = template;
            this.btnDelete.Template = template;
            this.btnRename.Template = template;
            this.btnDuplicate.Template = template;
        }

        #endregion


    }
}
