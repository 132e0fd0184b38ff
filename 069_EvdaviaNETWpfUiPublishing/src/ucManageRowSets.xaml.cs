/*
 * Lists the row sets of an Excel workbook and exposes the list's buttons as events. RowSetManager
 * supplies the names, and ManageRowSetsBackEnd holds them as RowSetsMeta items in an observable
 * collection. ucManageRowSets finds that back end in LayoutRoot's DataContext and fills it from
 * the workbook in its constructor. It forwards each button click to subscribers of its Add, Edit,
 * Delete, Rename, Duplicate and Help events.
 */
namespace Evdavia.NET.WpfUi.Publishing
{
    using System;
    using System.Windows;
    using System.Windows.Controls;
    using System.ComponentModel;
    using System.Windows.Media;

    using System.Collections.ObjectModel;

    using xls = Evdavia.XLBI;
    using Excel = Microsoft.Office.Interop.Excel;

    /// <summary>
    /// Name and path pair shown in the list; LoadRowSets sets only the name and leaves RowSetPath
    /// as String.Empty.
    /// </summary>
    public class RowSetsMeta
    {
        public string Name { get; set; }
        public string RowSetPath { get; set; }
        public RowSetsMeta(string name, string rowSetPath)
        {
            this.Name = name;
            this.RowSetPath = rowSetPath;
        }
    }

    public class ManageRowSetsBackEnd : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        void NotifyPropertyChanged(string info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }

        /// <summary>
        /// Adding items notifies through the collection, while replacing it through RowSets raises
        /// PropertyChanged so bindings pick up the new instance.
        /// </summary>
        private ObservableCollection<RowSetsMeta> reportingTreesProperty = new ObservableCollection<RowSetsMeta>();
        public ObservableCollection<RowSetsMeta> RowSets
        {
            get { return reportingTreesProperty; }
            set
            {
                this.reportingTreesProperty = value;
                NotifyPropertyChanged("RowSets");
            }
        }

        public ManageRowSetsBackEnd()
        {
        }

        /// <summary>
        /// Appends one entry per name in the order GetRowsetNameList returns them, without clearing
        /// earlier entries, so loading the same workbook twice repeats every name.
        /// </summary>
        public void LoadRowSets(Excel.Workbook workbook)
        {

            var manager = new xls.RowSetManager(workbook);
            var rowset = manager.GetRowsetNameList();

            foreach (var item in rowset)
            {
                this.RowSets.Add(new RowSetsMeta(item, String.Empty));
                
            }
           

         
        }
    }

    /// <summary>
    /// Interaction logic for ucManageRowSets.xaml
    /// </summary>
    public partial class ucManageRowSets : UserControl
    {
        private Excel.Workbook _workbook = null;

        /// <summary>
        /// Each event passes on the clicked button as sender with the original routed event args;
        /// with no subscriber, the click does nothing.
        /// </summary>
        public event EventHandler AddClick;
        public event EventHandler EditClick;
        public event EventHandler DeleteClick;
        public event EventHandler RenameClick;
        public event EventHandler DuplicateClick;
        public event EventHandler HelpClick;

        /// <summary>
        /// Null when nothing is selected; any item that is not a RowSetsMeta makes the cast throw.
        /// </summary>
        public RowSetsMeta SelectedRowSet
        {
            get { return (RowSetsMeta)(this.lstRowSets.SelectedItem); }
            set { this.lstRowSets.SelectedItem = value; }
        }

        /// <summary>
        /// Null unless LayoutRoot's DataContext is a ManageRowSetsBackEnd, which the constructor
        /// relies on.
        /// </summary>
        public ManageRowSetsBackEnd DataSource
        {
            get { return this.LayoutRoot.DataContext as ManageRowSetsBackEnd; }
        }

        public ucManageRowSets(Excel.Workbook workbook)
        {
            this.InitializeComponent();
            this._workbook = workbook;
            // Must come after InitializeComponent, which creates LayoutRoot.
            this.DataSource.LoadRowSets(workbook);
            
            
            //add the button handlers

            this.btnAdd.Click += new RoutedEventHandler(btnAdd_Click);
            this.btnDelete.Click += new RoutedEventHandler(btnDelete_Click);
            this.btnEdit.Click += new RoutedEventHandler(btnEdit_Click);
            this.btnRename.Click += new RoutedEventHandler(btnRename_Click);

            this.btnDuplicate.Click += new RoutedEventHandler(btnDuplicate_Click);

            this.btnHelp.Click += new RoutedEventHandler(btnHelp_Click);

            this.Loaded+=new RoutedEventHandler(ucManageRowSets_Loaded);

            


            this.lblHeader.Text = LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_HEADERDETAIL", "Create new row sets and manage existing row sets here");

            // The header shows the same resource text again as its tooltip.
            this.lblHeader.ToolTip = LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_HEADERDETAIL", "Create new row sets and manage existing row sets here");
            
            // Edit, Delete and Copy use the same keys as ucManageLayouts, so a change to these
            // texts shows in both controls.
            this.setButtonText(this.btnAdd, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_ADDBUTTON", "Add"));
            this.setButtonText(this.btnEdit, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_EDITBUTTON", "Edit"));
            this.setButtonText(this.btnDelete, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_DELETEBUTTON", "Delete"));
            this.setButtonText(this.btnRename, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_RENAMEBUTTON", "Rename"));
            this.setButtonText(this.btnDuplicate, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_COPYBUTTON", "Copy"));
            this.setButtonText(this.btnHelp, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_HELPBUTTON", "Help"));


        }
        /// <summary>
        /// Expects a Grid whose first child is a TextBlock; this version also copies the text into
        /// that TextBlock's tooltip.
        /// </summary>
        void setButtonText(Button button, string text)
        {
            TextBlock tbButton = (TextBlock)((Grid)button.Content).Children[0];
            tbButton.Text = text;
            tbButton.ToolTip = text;
        }
        void lstRowSets_ItemMouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // Only with a selection: the Edit path runs directly with this control as sender,
            // under a wait cursor that is restored after the handlers return.
            if (this.lstRowSets.SelectedIndex >= 0)
            {
                this.Cursor = System.Windows.Input.Cursors.Wait;
                this.btnEdit_Click(this, e);
                this.Cursor = System.Windows.Input.Cursors.Arrow;
            }
        }
        void ucManageRowSets_Loaded(object sender, RoutedEventArgs e)
        {
            this.setFocusToList();
        }
        public void setFocusToList()
        {
            // Selecting index 0 before focusing leaves the first row set selected when the control
            // loads.
            this.lstRowSets.SelectedIndex = 0;
            lstRowSets.Focus();
        }

        void btnDuplicate_Click(object sender, RoutedEventArgs e)
        {
            if (this.DuplicateClick != null)
            {
                this.DuplicateClick(sender, e);
            }
        }

        /// <summary>
        /// Rename exists only on this control; ucManageLayouts has no matching event.
        /// </summary>
        void btnRename_Click(object sender, RoutedEventArgs e)
        {
            if (this.RenameClick != null)
            {
                this.RenameClick(sender, e);
            }
        }

        void btnEdit_Click(object sender, RoutedEventArgs e)
        {
            if (this.EditClick != null)
            {
                this.EditClick(sender, e);
            }
        }

        void btnDelete_Click(object sender, RoutedEventArgs e)
        {
            if (this.DeleteClick != null)
            {
                this.DeleteClick(sender, e);
            }
        }
        void btnAdd_Click(object sender, RoutedEventArgs e)
        {
            if (this.AddClick != null)
            {
                this.AddClick(sender, e);
            }
        }

        void btnHelp_Click(object sender, RoutedEventArgs e)
        {
            if (this.HelpClick != null)
            {
                this.HelpClick(sender, e);
            }
        }

        /// <summary>
        /// Colours all six buttons, then applies the template through the one-argument overload;
        /// calling the template overload alone leaves each button's foreground as it was.
        /// </summary>
        public void SetButtonTemplates(ControlTemplate template, Brush foreground)
        {
            this.btnAdd.Foreground = foreground;
            this.btnEdit.Foreground = foreground;
            this.btnDelete.Foreground = foreground;
            this.btnRename.Foreground = foreground;
            this.btnDuplicate.Foreground = foreground;
            this.btnHelp.Foreground = foreground;
            this.SetButtonTemplates(template);
        }
        public void SetButtonTemplates(ControlTemplate template)
        {
            this.btnAdd.Template = template;
            this.btnEdit.Template = template;
            this.btnDelete.Template = template;
            this.btnRename.Template = template;
            this.btnDuplicate.Template = template;
            this.btnHelp.Template = template;
        }
    }
}
