/*
 * Lets the user choose which publishing directives apply to a workbook and which worksheets each
 * one sends. The state lives in a SetupPublishingBackEnd taken from the layout root's DataContext.
 * The constructor loads directives and worksheets into it, and add and remove move a DirectiveMeta
 * between its Directives and DirectivesInUse collections. The worksheet checkboxes report to it
 * against the selected in-use directive. Selecting an in-use directive reopens that directive's
 * file to decide whether worksheet choice is allowed, and Save passes the result to the backend
 * with the workbook.
 */
using System;
using System.Collections.Generic;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Ink;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using Evdavia.NET.Publishing;
using Workbook = Microsoft.Office.Interop.Excel.Workbook;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class ucSetupDistribution : UserControl
    {
        Workbook _workbook;
        string _distPath;
        /// <summary>
        /// Null when the DataContext is not a SetupPublishingBackEnd, because the as cast does not
        /// throw.
        /// </summary>
        public SetupPublishingBackEnd DataSource
        {
            get
            {
                return this.LayoutRoot.DataContext as SetupPublishingBackEnd;
            }
        }

        public ucSetupDistribution(Workbook workbook, string distributionPath)
        {
            InitializeComponent();
            try
            {
                _workbook = workbook;
                _distPath = distributionPath;

                Loaded += new RoutedEventHandler(ucSetupDistribution_Loaded);
                this.btnAdd.Click += new RoutedEventHandler(btnAdd_Click);
                this.btnRemove.Click += new RoutedEventHandler(btnRemove_Click);
                lstDirectives.MouseDoubleClick += new MouseButtonEventHandler(lstDirectives_MouseDoubleClick);
                lstDirectivesInUse.MouseDoubleClick += new MouseButtonEventHandler(lstDirectivesInUse_MouseDoubleClick);
                lstDirectivesInUse.SelectionChanged += new SelectionChangedEventHandler(lstDirectivesInUse_SelectionChanged);
                // Any exception while loading from the backend is caught and dropped, so
                // construction still completes with whatever lists were filled.
                try
                {
                    DataSource.LoadDirectives(_workbook, _distPath);
                    DataSource.LoadWorksheets(_workbook);
                    DataSource.ClearCheckboxes += new EventHandler(DataSource_ClearCheckboxes);
                }
                catch (Exception w)
                {
                }
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        /// <summary>
        /// Focuses the first in-use directive if there is one, otherwise the first available
        /// directive; when both lists are empty, nothing is selected.
        /// </summary>
        private void ucSetupDistribution_Loaded(object sender, RoutedEventArgs e)
        {
            // set the selected row
            if (this.lstDirectivesInUse.Items.Count > 0)
            {
                this.lstDirectivesInUse.SelectedIndex = 0;
                this.lstDirectivesInUse.Focus();
            }
            else
            {
                if (this.lstDirectives.Items.Count > 0)
                {
                    this.lstDirectives.SelectedIndex = 0;
                    this.lstDirectives.Focus();
                }
            }
        }

        /// <summary>
        /// Double-clicks reuse the button handlers, which act on the list's selected item rather
        /// than on the point clicked.
        /// </summary>
        private void lstDirectivesInUse_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            btnRemove_Click(lstDirectivesInUse, new RoutedEventArgs());
        }

        /// <summary>
        /// Unchecks every worksheet item in the list; the backend raises this through its
        /// ClearCheckboxes event.
        /// </summary>
        private void DataSource_ClearCheckboxes(object sender, EventArgs e)
        {
            foreach (var w in this.lstWorksheets.Items)
            {
                var item = (WorksheetMeta)w;
                item.Checked = false;
            }
        }

        private void lstDirectives_MouseDoubleClick(object sender, MouseButtonEventArgs e)
        {
            btnAdd_Click(lstDirectives, new RoutedEventArgs());
        }

        /// <summary>
        /// Worksheet choice is disabled and the instructions are shown when any enabled channel of
        /// the selected directive's file (email, FTP or directory) preserves formulas. In that case
        /// doPreserveFormulas is false, and it is passed to LoadWorksheetsVisually. Example: an
        /// enabled FTP channel set to Preserve disables worksheets even when email does not
        /// preserve.
        /// </summary>
        void lstDirectivesInUse_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            try
            {
                if (lstDirectivesInUse.Items.Count > 0 && lstDirectivesInUse.SelectedItem != null)
                {
                    DirectiveMeta meta = (DirectiveMeta)lstDirectivesInUse.SelectedItem;
                    bool doPreserveFormulas = false; 
                    PublishingDirective pd = new PublishingDirective(meta.FileName);
                    // When the email channel has no Formulas, the FTP and directory channels are
                    // not checked and worksheets stay enabled.
                    if (pd.EmaileDirective.FileDetails.Formulas != null)
                    {
                        if ((pd.EmaileDirective.FileDetails.Formulas.fileFormulas == Evdavia.NET.Publishing.Interfaces.eFileFormulas.Preserve && pd.EmaileDirective.isEnabled) || (pd.FTPDirective.FileDetails.Formulas.fileFormulas == Evdavia.NET.Publishing.Interfaces.eFileFormulas.Preserve && pd.FTPDirective.isEnabled) || (pd.DirectoryDirective.FileDetails.Formulas.fileFormulas == Evdavia.NET.Publishing.Interfaces.eFileFormulas.Preserve && pd.DirectoryDirective.isEnabled))
                        {
                            doPreserveFormulas = false;
                            DataSource.WorksheetsEnabled = false;
                        }
                        else
                        {
                            doPreserveFormulas = true;
                            DataSource.WorksheetsEnabled = true;
                        }
                    }
                    else
                    {
                        doPreserveFormulas = true;
                        DataSource.WorksheetsEnabled = true;
                    }
                    if (doPreserveFormulas)
                    {
                        this.txtPreserveFormulasInstructions.Visibility = Visibility.Hidden;
                    }
                    else
                    {
                        this.txtPreserveFormulasInstructions.Visibility = Visibility.Visible;
                    }
                    this.DataSource.LoadWorksheetsVisually(_workbook, (DirectiveMeta)lstDirectivesInUse.SelectedItem, doPreserveFormulas);
                }
                else
                {
                    // With no selection, for example after the last in-use directive is removed,
                    // the plain worksheet list is reloaded.
                    this.DataSource.LoadWorksheets(_workbook);
                }
            }
            catch (Exception ex)
            {
                modCommon.AppErrorHandler(ex);
            }
        }

        /// <summary>
        /// Sets only the foreground of both buttons; the other overload applies the template.
        /// </summary>
        public void SetButtonTemplates(ControlTemplate template, System.Windows.Media.Brush foreground)
        {
            this.btnAdd.Foreground = foreground;
            this.btnRemove.Foreground = foreground;
        }

        public void SetButtonTemplates(ControlTemplate template)
        {
            this.btnAdd.Template = template;
            this.btnRemove.Template = template;
        }

        public void Save()
        {
            //  save the worksheets node
            DataSource.Save(_workbook);
        }

        /// <summary>
        /// Moves the selected in-use directive back to the available list. A failure in Remove is
        /// caught, and the directive is still added to Directives.
        /// </summary>
        private void btnRemove_Click(object sender, RoutedEventArgs e)
        {
            if (lstDirectivesInUse.SelectedIndex > -1)
            {
                DirectiveMeta inUse = (DirectiveMeta)lstDirectivesInUse.SelectedItem;
                try
                {
                    DataSource.DirectivesInUse.Remove(inUse);
                }
                catch (Exception ec)
                {
                    string st = ec.Message;
                }
                DataSource.Directives.Add(inUse);
            }
        }

        /// <summary>
        /// Moves the selected available directive into use and selects it. Selecting it raises
        /// SelectionChanged, which loads that directive's worksheets.
        /// </summary>
        private void btnAdd_Click(object sender, RoutedEventArgs e)
        {
            if (lstDirectives.SelectedIndex > -1)
            {
                DirectiveMeta sel = (DirectiveMeta)lstDirectives.SelectedItem;
                DataSource.Directives.Remove(sel);
                DataSource.DirectivesInUse.Add(sel);
                lstDirectivesInUse.SelectedItem = sel;
            }
        }

        /// <summary>
        /// Selects the row holding the checkbox, then records the sheet against the selected in-use
        /// directive, which is null when none is selected.
        /// </summary>
        private void checkBox_Checked(object sender, RoutedEventArgs e)
        {
            var cb = (sender as CheckBox);
            var listboxitem = this.getListBoxItem(cb);
            this.lstWorksheets.SelectedItem = listboxitem;
            var worksheetItem = (WorksheetMeta)listboxitem.DataContext;
            var directive = (DirectiveMeta)lstDirectivesInUse.SelectedItem;
            DataSource.SheetChecked(directive, worksheetItem);
        }

        /// <summary>
        /// Mirrors checkBox_Checked but removes the sheet from the selected in-use directive
        /// through SheetUnchecked.
        /// </summary>
        private void checkBox_Unchecked(object sender, RoutedEventArgs e)
        {
            var cb = (sender as CheckBox);
            var listboxitem = this.getListBoxItem(cb);
            this.lstWorksheets.SelectedItem = listboxitem;
            var worksheetItem = (WorksheetMeta)listboxitem.DataContext;
            var directive = (DirectiveMeta)lstDirectivesInUse.SelectedItem;
            DataSource.SheetUnchecked(directive, worksheetItem);
        }

        /// <summary>
        /// Walks up a fixed visual chain: CheckBox, Grid, StackPanel, ContentPresenter, Border,
        /// ListBoxItem. Each step is a hard cast, so any change to the nesting in the item template
        /// throws InvalidCastException here.
        /// </summary>
        private ListBoxItem getListBoxItem(CheckBox checkbox)
        {
            Grid grid = (Grid)VisualTreeHelper.GetParent(checkbox);
            StackPanel stackPanel = (StackPanel)VisualTreeHelper.GetParent(grid);
            ContentPresenter contentPresenter = (ContentPresenter)VisualTreeHelper.GetParent(stackPanel);
            Border border = (Border)VisualTreeHelper.GetParent(contentPresenter);
            return (ListBoxItem)VisualTreeHelper.GetParent(border);
        }

        private void setupDistribution_Loaded(object sender, RoutedEventArgs e)
        {
            // Each caption is looked up from language resources, with an English fallback.
            this.txtSelectDistributionInstructions.Text = LangResource.GetResValue("PUBLISHUI_UCSETUPDISTRIBUTION_SELECTDISTRIBUTIONINSTRUCTIONS", "Select Distribution Instructions");
            this.txtDistributionInstructionsVerbose.Text = LangResource.GetResValue("PUBLISHUI_UCSETUPDISTRIBUTION_PLEASE_SELECT_DISTRIBUTION_INSTRUCTIONS", "Please select the distribution instructions to use with this workbook and specify which worksheets to send via each distribution instruction. Use the 'Save Excel Template' functionality in Report Manager to save these selections for this workbook.");

            this.txtAvailableInstructions.Text = LangResource.GetResValue("PUBLISHUI_UCSETUPDISTRIBUTION_AVAILABLE_INSTRUCTIONS", "Available Instructions");
            this.txtInstructionsInUse.Text = LangResource.GetResValue("PUBLISHUI_UCSETUPDISTRIBUTION_INSTRUCTIONS_IN_USE", "Instructions In Use");
            this.txtWorksheetsToSend.Text = LangResource.GetResValue("PUBLISHUI_UCSETUPDISTRIBUTION_WORKSHEETS_TO_SEND", "Worksheets To Send");
        }
    }
}
