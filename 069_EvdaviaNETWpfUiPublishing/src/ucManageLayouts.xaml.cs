/*
 * User control that lists the layouts of an Excel workbook and exposes its buttons as events. The
 * list binds to a ManageLayoutsBackEnd taken from LayoutRoot's DataContext, which the constructor
 * points at the workbook and loads. The control takes no action of its own. It forwards clicks to
 * subscribers of GenerateClick, EditClick, DeleteClick, DuplicateClick and HelpClick, which read
 * SelectedLayout.
 */
namespace Evdavia.NET.WpfUi.Publishing
{
    using System.Windows.Media;
    using System.Windows.Controls;
    using System;
    using System.Windows;

    using Excel = Microsoft.Office.Interop.Excel;

    using xls = Evdavia.XLBI;
    /// <summary>
    /// Interaction logic for ucManageLayouts.xaml
    /// </summary>
    /// 

    public partial class ucManageLayouts : UserControl
    {
        /// <summary>
        /// Each event is raised with the clicked button as sender and the original routed event
        /// args; with no subscriber, a click does nothing.
        /// </summary>
        public event EventHandler GenerateClick;
        public event EventHandler EditClick;
        public event EventHandler DeleteClick;
        public event EventHandler DuplicateClick;
        public event EventHandler HelpClick;

        /// <summary>
        /// Null when nothing is selected; a selected item that is not a LayoutsMeta makes the cast
        /// throw.
        /// </summary>
        public LayoutsMeta SelectedLayout
        {
            get { return (LayoutsMeta)(lstLayouts.SelectedItem); }
            set { lstLayouts.SelectedItem = value; }
        }

        /// <summary>
        /// Null unless LayoutRoot's DataContext is a ManageLayoutsBackEnd, and the constructor's
        /// calls depend on that.
        /// </summary>
        public ManageLayoutsBackEnd DataSource
        {
            get { return this.LayoutRoot.DataContext as ManageLayoutsBackEnd; }
        }

        public ucManageLayouts(Excel.Workbook workbook)
        {
            this.InitializeComponent();
            // Runs after InitializeComponent, which creates LayoutRoot; the workbook is set before
            // the layouts are loaded.
            this.DataSource.SetWorkbook(workbook);
            this.DataSource.LoadLayouts();

            //add the button handlers

            this.btnGenerate.Click += new RoutedEventHandler(btnGenerate_Click);
            this.btnDelete.Click += new RoutedEventHandler(btnDelete_Click);
            this.btnEdit.Click += new RoutedEventHandler(btnEdit_Click);
            this.btnDuplicate.Click += new RoutedEventHandler(btnDuplicate_Click);
            this.btnHelp.Click += new RoutedEventHandler(btnHelp_Click);
            this.Loaded+=new RoutedEventHandler(ucManageLayouts_Loaded);

            this.lblHeader.Text = LangResource.GetResValue("PUBLISHUI_MANAGELAYOUTS_LAYOUTHEADING", "Layout Management");
            this.setButtonText(this.btnGenerate, LangResource.GetResValue("PUBLISHUI_MANAGELAYOUTS_GENERATEBUTTON", "Generate"));
            // Edit, Delete and Copy use the row-set resource keys, so their texts are shared with
            // ucManageRowSets.
            this.setButtonText(this.btnEdit, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_EDITBUTTON", "Edit"));
            this.setButtonText(this.btnDelete, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_DELETEBUTTON", "Delete"));
            this.setButtonText(this.btnDuplicate, LangResource.GetResValue("PUBLISHUI_MANAGEROWSETS_COPYBUTTON", "Copy"));
            this.setButtonText(this.btnHelp, LangResource.GetResValue("PUBLISHUI_MANAGELAYOUTS_HELPBUTTON", "Help"));

        }
        /// <summary>
        /// Expects the button's content to be a Grid whose first child is a TextBlock; any other
        /// content makes the casts throw.
        /// </summary>
        void setButtonText(Button button, string text)
        {
            ((TextBlock)((Grid)button.Content).Children[0]).Text = text;
        }
        void lstRowSets_ItemMouseDoubleClick(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {
            // Acts only when an item is selected. It calls the Edit path directly with this
            // control as sender, under a wait cursor that is restored after the handlers return.
            if (this.lstLayouts.SelectedIndex >= 0)
            {
                this.Cursor = System.Windows.Input.Cursors.Wait;
                this.btnEdit_Click(this, e);
                this.Cursor = System.Windows.Input.Cursors.Arrow;
            }
        }
        void ucManageLayouts_Loaded(object sender, RoutedEventArgs e)
        {
            this.setFocusToList();
          
        }
        public void setFocusToList()
        {
            // Selects the first item before taking focus, so Loaded leaves the first layout
            // selected.
            this.lstLayouts.SelectedIndex = 0;
            this.lstLayouts.Focus();
        }       

        void btnDuplicate_Click(object sender, RoutedEventArgs e)
        {
            if (this.DuplicateClick != null)
            {
                this.DuplicateClick(sender, e);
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

        void btnGenerate_Click(object sender, RoutedEventArgs e)
        {
            if (this.GenerateClick != null)
            {
                this.GenerateClick(sender, e);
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
        /// Sets the text colour on all five buttons, then applies the template through the
        /// one-argument overload.
        /// </summary>
        public void SetButtonTemplates(ControlTemplate template, Brush foreground)
        {
            this.btnGenerate.Foreground = foreground;
            this.btnEdit.Foreground = foreground;
            this.btnDelete.Foreground = foreground;
            this.btnDuplicate.Foreground = foreground;
            this.btnHelp.Foreground = foreground;
            this.SetButtonTemplates(template);
        }
        public void SetButtonTemplates(ControlTemplate template)
        {
            this.btnGenerate.Template = template;
            this.btnEdit.Template = template;
            this.btnDelete.Template = template;
            this.btnDuplicate.Template = template;
            this.btnHelp.Template = template;
        }
    }
}
