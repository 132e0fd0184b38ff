/*
 * Tracks which distribution directives an Excel workbook uses and which worksheets each one
 * covers, and exposes that state to WPF binding. LoadDirectives fills Directives from the .rul
 * files under a distribution folder. It then moves each directive the workbook already links to
 * into DirectivesInUse, with its linked sheet names. LoadWorksheets and LoadWorksheetsVisually
 * fill Worksheets with check states, SheetChecked and SheetUnchecked edit a directive's sheet
 * names, and Save writes every directive and sheet pair back to the workbook. Changes to
 * DirectivesInUse switch WorksheetsEnabled and, when it empties, raise ClearCheckboxes so the view
 * can uncheck its items.
 */
using Evdavia.NET.Publishing;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Media.Animation;
using System.Runtime.CompilerServices;
using IO = System.IO;
using Microsoft.Office.Interop.Excel;
using System.ComponentModel;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class Screen_1 : System.Windows.Controls.UserControl
    {
        public Screen_1()
        {
            this.InitializeComponent();
        }
    }

    /// <summary>
    /// A directive keyed by Name, which is the file name without its .rul part; FileName keeps the
    /// path it was loaded from, and SheetNames lists the worksheets linked to it, duplicates
    /// allowed.
    /// </summary>
    public class DirectiveMeta
    {
        public string Name { get; set; }
        public string FileName { get; set; }
        public List<string> SheetNames { get; set; }

        /// <summary>
        /// Shared constructor body; gives each instance a non-null, empty SheetNames before the
        /// three-argument constructor replaces it.
        /// </summary>
        private void directiveMeta(string name, string filename)
        {
            this.Name = name;
            this.FileName = filename;
            this.SheetNames = new List<string>();
        }

        public DirectiveMeta(string name, string filename)
        {
            this.directiveMeta(name, filename);
        }
        public DirectiveMeta(string name, string filename, List<string> sheetNames)
        {
            this.directiveMeta(name, filename);
            // Stores the caller's list reference, so adds and removes made through this directive
            // change that same list.
            this.SheetNames = sheetNames;
        }
    }

    /// <summary>
    /// One row of the worksheet list; Checked marks whether the sheet is linked to the directive
    /// being edited.
    /// </summary>
    public class WorksheetMeta
    {
        public string Name { get; set; }
        public bool Checked { get; set; }

        public WorksheetMeta(string name)
        {
            this.Name = name;
            this.Checked = false;
        }

        public WorksheetMeta(string name, bool isChecked)
        {
            this.Name = name;
            this.Checked = isChecked;
        }
    }

    public class SetupPublishingBackEnd : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;
        /// <summary>
        /// Raised when DirectivesInUse becomes empty; the back end never resets
        /// WorksheetMeta.Checked itself, so unchecking is left to whoever handles this event.
        /// </summary>
        public event EventHandler ClearCheckboxes;

        /// <summary>
        /// The setters below pass their own property names, so bindings refresh when a whole
        /// collection or flag is replaced.
        /// </summary>
        void NotifyPropertyChanged(string info)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(info));
            }
        }

        private ObservableCollection<DirectiveMeta> directivesProperty = new ObservableCollection<DirectiveMeta>();
        public ObservableCollection<DirectiveMeta> Directives
        {
            get { return directivesProperty; }
            set
            {
                this.directivesProperty = value;
                NotifyPropertyChanged("Directives");
            }
        }

        private ObservableCollection<DirectiveMeta> directivesInUseProperty = new ObservableCollection<DirectiveMeta>();
        /// <summary>
        /// The CollectionChanged handler is attached only to the instance created here, so a
        /// collection assigned through this setter does not drive WorksheetsEnabled.
        /// </summary>
        public ObservableCollection<DirectiveMeta> DirectivesInUse
        {
            get { return directivesInUseProperty; }
            set
            {
                this.directivesInUseProperty = value;

                NotifyPropertyChanged("DirectivesInUse");
            }
        }

        private ObservableCollection<WorksheetMeta> worksheetsProperty = new ObservableCollection<WorksheetMeta>();
        public ObservableCollection<WorksheetMeta> Worksheets
        {
            get { return worksheetsProperty; }
            set
            {
                this.worksheetsProperty = value;
                NotifyPropertyChanged("Worksheets");
            }
        }

        private bool worksheetsEnabledProperty;
        public bool WorksheetsEnabled
        {
            get { return worksheetsEnabledProperty; }
            set
            {
                worksheetsEnabledProperty = value;
                NotifyPropertyChanged("WorksheetsEnabled");
            }
        }



        public SetupPublishingBackEnd()
        {
            SetupPublishingBackEnd_Constructor();
        }

        private void SetupPublishingBackEnd_Constructor()
        {
            // Hooks the initial DirectivesInUse so every add, remove or clear re-evaluates
            // WorksheetsEnabled.
            this.DirectivesInUse.CollectionChanged += new System.Collections.Specialized.NotifyCollectionChangedEventHandler(DirectivesInUse_CollectionChanged);
        }

        /// <summary>
        /// Runs after each change, including the Clear in LoadDirectives: a count of 0 raises
        /// ClearCheckboxes before disabling the worksheet list, and any other count enables it.
        /// </summary>
        private void DirectivesInUse_CollectionChanged(object sender, System.Collections.Specialized.NotifyCollectionChangedEventArgs e)
        {
            if (this.DirectivesInUse.Count > 0)
            {
                this.WorksheetsEnabled = true;
            }
            else
            {
                // Uncheck all the worksheets.
                ClearItemCheckboxes();

                this.WorksheetsEnabled = false;
            }
        }

        private void ClearItemCheckboxes()
        {
            if (this.ClearCheckboxes != null)
            {
                this.ClearCheckboxes(this, new EventArgs());
            }
        }

        public void SheetChecked(DirectiveMeta directive, WorksheetMeta worksheet)
        {
            // No existing-entry check, so checking the same sheet twice stores it twice and Save
            // then writes two links.
            directive.SheetNames.Add(worksheet.Name);
        }

        public void SheetUnchecked(DirectiveMeta directive, WorksheetMeta worksheet)
        {
            // List.Remove drops only the first matching entry and does nothing when the name is
            // absent.
            directive.SheetNames.Remove(worksheet.Name);
        }

        /// <summary>
        /// Set while the timer chain started by LoadWorksheetsVisually is adding sheets; further
        /// calls to that method return at once until the tick that adds the last sheet clears it.
        /// </summary>
        private bool _worksheetsLoading = false;
        /// <summary>
        /// Rebuilds each in-use directive's SheetNames from the links stored in the workbook, then
        /// refills Worksheets with every visible worksheet, all unchecked; links naming a directive
        /// not in use are ignored, and chart sheets fail the Worksheet type test.
        /// </summary>
        public void LoadWorksheets(Workbook workbook)
        {
            // Clear the selected sheetnames.
            foreach (DirectiveMeta directive in this.DirectivesInUse)
            {
                directive.SheetNames.Clear();
            }

            // If no directives are used, you are done.
            if (this.DirectivesInUse.Count > 0)
            {
                WorkbookPublishingInfo wbpi = new WorkbookPublishingInfo(workbook);
                foreach (WorksheetPublishingDirectiveLink wpdl in wbpi.PublishingDirectiveLinks)
                {
                    // Get the filename.
                    string name = wpdl.PublishingDirectiveName;
                    // Link names get the same .rul trimming as file names, so a link to
                    // 'Sales.rul' and one to 'Sales' both match the directive named 'Sales'.
                    name = this.getNameFromFileName(name);

                    // Get the sheet name.
                    string sheetName = wpdl.SheetName;

                    if (this.containsDirective(name))
                    {
                        // Check the item.
                        this.DirectivesInUse[this.getDirectiveIndex(name)].SheetNames.Add(sheetName);
                    }
                }
            }

            this.Worksheets.Clear();
            foreach (Object shObj in workbook.Sheets)
            {
                if (shObj is Worksheet)
                {
                    Worksheet sheet = (Worksheet)shObj;
                    // Load all visible sheet's names.
                    if (sheet.Visible == XlSheetVisibility.xlSheetVisible)
                    {
                        this.Worksheets.Add(new WorksheetMeta(sheet.Name));
                    }
                }
            }
        }

        /// <summary>
        /// Counts the items before the first one with this name; when none matches the loop runs
        /// out and the result equals DirectivesInUse.Count, e.g. 3 for a three-item list.
        /// </summary>
        private int getDirectiveIndex(string dirName)
        {
            int cnt = 0;
            foreach (DirectiveMeta dir in this.DirectivesInUse)
            {
                if (dir.Name == dirName)
                {
                    break;
                }
                cnt++;
            }

            return cnt;
        }

        /// <summary>
        /// Builds the sheet list for one directive and hands it to a timer chain that adds it to
        /// Worksheets one item at a time. With bConvertFormulas true only visible worksheets are
        /// listed, each checked if the directive already names it; with false every worksheet,
        /// hidden ones too, is listed checked and added to SheetNames if missing.
        /// </summary>
        public void LoadWorksheetsVisually(Workbook workbook, DirectiveMeta directive, bool bConvertFormulas)
        {
            // Calls made while an earlier chain is still running are dropped, not queued.
            if (!_worksheetsLoading)
            {
                _worksheetsLoading = true;

                List<WorksheetMeta> sheets = new List<WorksheetMeta>();

                foreach (Object shObj in workbook.Sheets)
                {
                    if (shObj is Worksheet)
                    {
                        Worksheet sheet = (Worksheet)shObj;
                        if (bConvertFormulas)
                        {
                            // Load all visible sheet's names.
                            if (sheet.Visible == XlSheetVisibility.xlSheetVisible)
                            {
                                bool bSheetChecked = directive.SheetNames.Contains(sheet.Name);
                                sheets.Add(new WorksheetMeta(sheet.Name, bSheetChecked));
                            }
                        }
                        else   // Save formulas, check all sheets.
                        {
                            sheets.Add(new WorksheetMeta(sheet.Name, true));
                            if (!directive.SheetNames.Contains(sheet.Name))
                                directive.SheetNames.Add(sheet.Name);
                        }
                    }
                }

                // Emptied before the first tick so the chain appends to an empty list.
                this.Worksheets.Clear();

                // The first step waits 1 ms; each later step waits 50 ms.
                loadSheets(sheets, 0, 1);
            }
        }

        /// <summary>
        /// Schedules one step: a new DispatcherTimer carries the list and the next index in its
        /// Tag, so the step runs on the UI dispatcher after the given delay.
        /// </summary>
        private void loadSheets(List<WorksheetMeta> sheets, int startIndex, int interval)
        {
            System.Windows.Threading.DispatcherTimer timerLoad = new System.Windows.Threading.DispatcherTimer();
            timerLoad.Interval = TimeSpan.FromMilliseconds(interval);
            timerLoad.Tick += new EventHandler(timerLoad_Tick);
            timerLoad.Tag = new object[] { sheets, startIndex };
            timerLoad.Start();
        }

        /// <summary>
        /// Stops its own timer so each timer fires once, adds the sheet at the carried index and
        /// schedules the next index. For three sheets, the ticks for indexes 0, 1 and 2 each add
        /// one sheet; the tick for 2 also clears _worksheetsLoading, since 2 equals Count minus 1;
        /// the tick for 3 adds and schedules nothing.
        /// </summary>
        void timerLoad_Tick(object sender, EventArgs e)
        {
            try
            {
                System.Windows.Threading.DispatcherTimer timer = (System.Windows.Threading.DispatcherTimer)sender;

                timer.Stop();

                object[] objects = (object[])timer.Tag;
                List<WorksheetMeta> sheets = (List<WorksheetMeta>)objects[0];
                int index = (int)objects[1];

                if (index < sheets.Count)
                {
                    // Adds a copy, so the bound items are separate objects from those built in
                    // LoadWorksheetsVisually.
                    this.Worksheets.Add(new WorksheetMeta(sheets[index].Name, sheets[index].Checked));
                    loadSheets(sheets, index + 1, 50);
                }

                if (index == sheets.Count - 1)
                {
                    _worksheetsLoading = false;
                }
            }
            catch (Exception ex)
            {
                // An exception raised before the next step is scheduled ends the chain here.
                modCommon.AppErrorHandler(ex);
            }
        }

        /// <summary>
        /// Resets both directive lists, fills Directives from the .rul files under distPath, then
        /// moves each directive the workbook links to into DirectivesInUse and restores its sheet
        /// names from those links.
        /// </summary>
        public void LoadDirectives(Workbook workbook, string distPath)
        {
            // Clear both lists.
            this.Directives.Clear();
            // This Clear fires the CollectionChanged handler, which raises ClearCheckboxes and
            // sets WorksheetsEnabled to false before anything is reloaded.
            this.DirectivesInUse.Clear();

            PublishingDirectivesManager pdm = new PublishingDirectivesManager(distPath);

            // Load all the Directives.
            string[] files = pdm.FileList();
            if (files.Count() > 0)
            {
                foreach (string path in files)
                {
                    // Get the filename.
                    string fileName = this.getFilenameFromPath(path);

                    // Get the name.
                    string name = this.getNameFromFileName(fileName);

                    // Add to list.
                    this.Directives.Add(new DirectiveMeta(name, path));
                }
            }
            else
            {
                // Thrown after both lists were cleared, so the caller is left with empty lists;
                // the message is looked up by resource key with an English default.
                throw new Exception(LangResource.GetResValue("PUBLISHUI_ERRMSG_NODISTINSTRUCTIONS_CREATED_YET", "No Distribution Instructions have been created yet."));
            }

            // Load all the Directives from the Workbook.
            WorkbookPublishingInfo wbpi = new WorkbookPublishingInfo(workbook);
            foreach (WorksheetPublishingDirectiveLink wpdl in wbpi.PublishingDirectiveLinks)
            {
                // Get the filename.
                string name = wpdl.PublishingDirectiveName;
                name = this.getNameFromFileName(name);

                // Get the sheet name.
                string sheetName = wpdl.SheetName;

                // Check to see if DirectivesInUse contains the Directive from the Workbook.
                if (!this.containsDirective(name))
                {
                    // Moved on the first link that names it, added to DirectivesInUse and then
                    // removed from Directives, so it sits in only one list; a link naming a
                    // directive with no file under distPath matches nothing and is skipped.
                    DirectiveMeta directive = this.directivesProperty.ToList().Find(byDirectiveName(name));
                    if (directive != null)
                    {
                        // Move to the DirectivesInUse.
                        this.DirectivesInUse.Add(directive);
                        this.directivesProperty.Remove(directive);
                    }
                }

                // Every link for the same directive adds its sheet here, with no duplicate check.
                DirectiveMeta directiveInUse = this.directivesInUseProperty.ToList().Find(byDirectiveName(name));
                if (directiveInUse != null)
                {
                    // Check the sheet.
                    directiveInUse.SheetNames.Add(sheetName);
                }
            }
        }

        /// <summary>
        /// Builds a List.Find predicate matching Name exactly; null entries never match.
        /// </summary>
        private Predicate<DirectiveMeta> byDirectiveName(string directName)
        {
            return delegate (DirectiveMeta Item)
            {
                // Don't think this should ever occur, but just in case.
                if (Item != null)
                { return Item.Name == directName; }
                else { return false; }
            };
        }

        /// <summary>
        /// Linear scan of DirectivesInUse by exact, case-sensitive name.
        /// </summary>
        private bool containsDirective(string dirName)
        {
            bool contains = false;
            foreach (DirectiveMeta directive in this.DirectivesInUse)
            {
                if (directive.Name == dirName)
                {
                    contains = true;
                    break;
                }
            }

            return contains;
        }

        /// <summary>
        /// Keeps the text after the last backslash, e.g. 'C:\Dist\Sales.rul' gives 'Sales.rul'; a
        /// path with no backslash comes back whole, and forward slashes are not treated as
        /// separators.
        /// </summary>
        private string getFilenameFromPath(string path)
        {
            int lastPos = path.LastIndexOf("\\");
            if (lastPos > -1)
            {
                path = path.Substring(lastPos + 1);
            }

            return path;
        }

        /// <summary>
        /// Cuts at the last '.rul' anywhere in the string, not only at the end: 'Sales.rul' gives
        /// 'Sales' and 'Q1.rules.bak' gives 'Q1'; text without '.rul' comes back unchanged.
        /// </summary>
        private string getNameFromFileName(string filename)
        {
            int ruleFileExtLocation = filename.LastIndexOf(".rul");
            if (ruleFileExtLocation >= 0)
            {
                return filename.Substring(0, ruleFileExtLocation);
            }
            return filename;
        }

        /// <summary>
        /// Replaces every directive link in the workbook with one link per in-use directive and
        /// sheet name, then saves; an in-use directive with no sheets writes no link, so the next
        /// LoadDirectives leaves it in Directives.
        /// </summary>
        public void Save(Workbook workbook)
        {
            WorkbookPublishingInfo wbpi = new WorkbookPublishingInfo(workbook);
            wbpi.PublishingDirectiveLinks.Clear();

            foreach (DirectiveMeta directive in this.DirectivesInUse)
            {
                foreach (string sheetname in directive.SheetNames)
                {
                    wbpi.PublishingDirectiveLinks.Add(new WorksheetPublishingDirectiveLink { PublishingDirectiveName = directive.Name, SheetName = sheetname });
                }
            }

            wbpi.Save();
        }

    }
}
