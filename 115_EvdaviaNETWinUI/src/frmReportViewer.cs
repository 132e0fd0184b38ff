/*
 * Shows a modal tree of published reports grouped by folder, lets the user pick one, and passes
 * its ID back through the owning ReportViewer. On load it reads the window title and the licence
 * integration key from the SDK, copies the owner's session variables and credentials into the
 * first repository, and builds the tree, filtering reports by row masking. Running a report, by
 * button or double-click, turns the selected node's key into an ID and assigns SelectedReport,
 * which raises the owner's event. The window size is saved per user in the registry as
 * "width;height" after each resize and restored in the constructor.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

using Evdavia.NET.Integration.SDK;
using Microsoft.Win32;

using ARIntegrator = Evdavia.NET.Integration.SDK;

namespace Evdavia.NET.WinUI
{
    internal partial class frmReportViewer : Form
    {
        #region private variables                         
        
        /// <summary>
        /// Lower bounds applied after a user resize, and the fallback size when no usable saved
        /// size exists.
        /// </summary>
        private const int minimumHeight = 340;
        private const int minimumWidth  = 450;        

        /// <summary>
        /// Registry.GetValue and SetValue take a key name that starts with the root hive, hence the
        /// joined path.
        /// </summary>
        private const string userRoot = "HKEY_CURRENT_USER";
        private const string subKey = @"Software\Evdavia (Pty) Ltd\Sage Intelligence Reporting";
        private const string keyName = userRoot + "\\" + subKey;

        /// <summary>
        /// Holds -1 when Run was pressed with no report node selected.
        /// </summary>
        private long selected_report_id;

        /// <summary>
        /// Set by ApplyWhiteLabelling during Load and compared in LoadReportsMenu to choose the
        /// row-masking rule.
        /// </summary>
        private string strIntegrationPartnerKey { get; set; }        

        /// <summary>
        /// Registry.GetValue returns the given default when the value is missing but null when the
        /// key is missing, so the finally block turns null into the minimum size. A read error
        /// shows its message and falls back in the same way.
        /// </summary>
        private string SavedFormSize
        {
            get
            {
                string strFormSize = "";
                try
                {
                    strFormSize = (string)Registry.GetValue(keyName, "FormSize", $"{minimumWidth};{minimumHeight}");                   
                }            
                catch(Exception e)
                {
                    MessageBox.Show(e.Message);
                }
                finally 
                {
                    if (strFormSize == null)
                    {                        
                        strFormSize = $"{minimumWidth};{minimumHeight}";
                    }                        
                }
                return strFormSize;
            }
        }

        #endregion

        #region parent viewer class                               

        /// <summary>
        /// Must be set before the form loads, since Load and SelectedReport use it;
        /// ReportViewer.Show sets it before ShowDialog.
        /// </summary>
        internal ReportViewer Parent { get; set; }

       #endregion

        public frmReportViewer()
        {
            // The saved size is applied before the form is shown; the Load handler has not run
            // yet.
            InitializeComponent();
                       
            if (SavedFormSize != null)
            {
                ResizeForm(SavedFormSize);
            }            
        }

        public long SelectedReport
        {            
            get { return selected_report_id; }
            // Any value other than -1 raises the owner's ReportSelected before it is stored, so
            // Run with no report selected stores -1 without notifying anyone.
            set
            {
                if (value != -1)
                    Parent.RaiseReportSelectedEvent(value);
                selected_report_id = value;
            }
        }

        /// <summary>
        /// Fills the tree from the repository and selects the first visible report.
        /// </summary>
        private void LoadReportsMenu()
        {
            try
            {
                Application objApp = new Application();
                bool blnShowReport = false;
                System.Windows.Forms.TreeNode tnFolderNode, tnReportNode;
                System.Windows.Forms.TreeNode tnForcedSelectedNode;

                // Session variables are passed to the SDK application before its repository is
                // configured.
                if (Parent.SessionVariables != null)
                {
                    // Each value is cast to the concrete SessionVariable type, which is the type
                    // AddSessionVariable stores.
                    foreach (Evdavia.NET.Integration.Interfaces.SessionVariable sessionVariable in Parent.SessionVariables.Values)
                    {
                        objApp.AddSessionVariable(sessionVariable.Name, sessionVariable.Value);
                    }
                }

                // Only the first repository is used; its culture, tenant and credentials come from
                // the owner.
                Repository repository = (Repository)(objApp.Repositories[0]);
                repository.CultureCode = Parent.CultureCode;
                repository.TenantCode = Parent.TenantCode;
                repository.User = Parent.SystemUser;
                repository.Password = Parent.SystemUserPassword;

                this.tvReports.Nodes.Clear();
                this.tvReports.ShowLines = true;
                this.tvReports.ShowPlusMinus = false;
                this.tvReports.ShowRootLines = false;
                this.tvReports.BorderStyle = BorderStyle.Fixed3D;

                tnFolderNode = null;
                tnReportNode = null;
                tnForcedSelectedNode = null;

                foreach (Folder objFolder in repository.Folders)
                {
                    if (objFolder.PublishedReports.Count > 0)
                    {
                        // Folder keys start with "F" and report keys with "K"; GetSelectedReport
                        // relies on the "K" prefix to tell a report from a folder. Folders without
                        // published reports get no node.
                        tnFolderNode = tvReports.Nodes.Add("F" + objFolder.ID, objFolder.Name + " ");

                        foreach (Report objReport in objFolder.PublishedReports)
                        {
                            // For this key the flag splits reports into two sets: with row masking
                            // off only flagged reports appear, and with it on only unflagged ones.
                            // For any other key, unflagged reports always appear and flagged ones
                            // only when masking is off.
                            if (strIntegrationPartnerKey == "f0490fc1-8a05-460e-af1f-1181bbeb11c8")
                            {
                                if (!Parent.RowMaskingApplied)
                                {
                                    blnShowReport = objReport.ShowOnlyWhenNoRowMasking;
                                }
                                else if (Parent.RowMaskingApplied)
                                {
                                    blnShowReport = !objReport.ShowOnlyWhenNoRowMasking;
                                }
                                else
                                {
                                    blnShowReport = true;
                                }
                            }
                            else
                            {
                                if (objReport.ShowOnlyWhenNoRowMasking)
                                {
                                    blnShowReport = !Parent.RowMaskingApplied;
                                }
                                else
                                {
                                    blnShowReport = true;
                                }
                            }

                            if (blnShowReport)
                            {
                                // The description goes into Tag for the description box, and the
                                // first visible report is remembered so it can be selected.
                                tnReportNode = tnFolderNode.Nodes.Add("K" + objReport.ID, objReport.Name);
                                tnReportNode.NodeFont = new Font(this.tvReports.Font, FontStyle.Regular);
                                tnReportNode.Tag = objReport.Description;

                                if (tnForcedSelectedNode == null)
                                {
                                    tnForcedSelectedNode = tnReportNode;
                                }
                            }
                        }
                        // A folder whose reports were all filtered out is removed again.
                        if (tnFolderNode.Nodes.Count == 0)
                        {
                            tvReports.Nodes.Remove(tnFolderNode);
                        }
                    }

                    // Expands the most recently added folder node so its reports are visible.
                    if (tnFolderNode != null)
                    {
                        tnFolderNode.Expand();
                    }
                }

                // The first visible report in repository order, not sorted order, is selected and
                // its description is shown.
                if (tnForcedSelectedNode != null)
                {
                    this.tvReports.SelectedNode = tnForcedSelectedNode;
                    this.txtDescription.Text = tnForcedSelectedNode.Tag.ToString();
                }

                // Sort orders nodes at each level alphabetically by their text, replacing
                // repository order.
                this.tvReports.Sort();
                this.tvReports.Focus();

                // After sorting, the report selected above is selected again, so it matches the
                // description box. Otherwise selection moves to the first root node.
                if (tnForcedSelectedNode != null)
                {
                    this.tvReports.SelectedNode = tnForcedSelectedNode;
                }
                else if (this.tvReports.Nodes.Count > 0)
                {
                    this.tvReports.SelectedNode = this.tvReports.Nodes[0];
                }

                objApp = null;
            }
            catch (Exception ex)
            {
                // Any error stops the build and leaves whatever part of the tree was already
                // added.
                MessageBox.Show(ex.Message, My.Resources.ERROR_MESSAGE_HEADER, MessageBoxButtons.OK);
            }
        }

        /// <summary>
        /// Runs whatever node is selected; a folder or no selection yields -1, which SelectedReport
        /// stores without raising the event. The dialog stays open afterwards.
        /// </summary>
        private void btnRun_Click(object sender, EventArgs e)
        {
            try 
            {
                SelectedReport = GetSelectedReport();
            }
            catch(Exception ex)
            {
                ErrorHandler(ex.Message);
            }            
        }

        /// <summary>
        /// Parses the ID that follows the "K" prefix: a node named "K42" returns 42, and a folder
        /// node such as "F7" returns -1. A suffix that is not a number makes Convert throw, and
        /// btnRun_Click reports that error.
        /// </summary>
        private long GetSelectedReport()
        {
            if (this.tvReports.SelectedNode != null)
            {
                string strTag = null;
                ARIntegrator.Integrator objXLI;

                strTag = this.tvReports.SelectedNode.Name;
                if (strTag.Substring(0, 1) == "K")
                {                    
                    long id = Convert.ToInt64(strTag.Substring(1));
                    objXLI = new ARIntegrator.Integrator();
                    return id;
                }
            }
            return -1;
        }
        /// <summary>
        /// ApplyWhiteLabelling must run first so that strIntegrationPartnerKey is set before
        /// LoadReportsMenu filters reports.
        /// </summary>
        private void frmReportViewer_Load(object sender, EventArgs e)
        {
            try
            {
                ApplyWhiteLabelling();
                this.Icon = My.Resources.Viewer;
                LoadReportsMenu();                
            }
            catch(Exception ex)
            {
                ErrorHandler(ex.Message);
            }
        }        
        /// <summary>
        /// Hiding a form shown with ShowDialog ends the modal loop, so ReportViewer.Show continues
        /// and disposes the form.
        /// </summary>
        private void btnClose_Click(object sender, EventArgs e)
        {
            try 
            {
                this.Hide();
            }
            catch(Exception ex)
            {
                ErrorHandler(ex.Message);
            }            
        }

        /// <summary>
        /// Behaves exactly like the Run button, using the tree's current selection.
        /// </summary>
        private void tvReports_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            btnRun_Click(sender, e);
        }       
        private void ErrorHandler(string ErrorMessage)
        {
            MessageBox.Show(ErrorMessage, My.Resources.ERROR_MESSAGE_HEADER, MessageBoxButtons.OK, MessageBoxIcon.Warning);
        }

        private void tvReports_NodeMouseClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            // Folder nodes have no Tag, so clicking a folder clears the description box.
            this.txtDescription.Text = (string)e.Node.Tag;
        }

        /// <summary>
        /// The licence library is loaded before Specifics is read; the viewer alias becomes the
        /// window title.
        /// </summary>
        private void ApplyWhiteLabelling()
        {
            Integrator objSdk = new Integrator();
            objSdk.LoadLicenseIntegrationLibrary();

            this.Text = objSdk.Specifics.WhiteLabelling.ViewerAlias;
            strIntegrationPartnerKey = objSdk.Specifics.Licensing.IntegrationKey;
        }
       
        /// <summary>
        /// The minimum size is enforced only after the user finishes a resize, and the clamped size
        /// is what gets saved.
        /// </summary>
        private void frmReportViewer_ResizeEnd(object sender, EventArgs e)
        {
            int formHeight = this.Height;
            int formWidth = this.Width;

            if (formHeight < minimumHeight)
            {
                this.Height = minimumHeight;
            }
            if (formWidth < minimumWidth)
            {
                this.Width = minimumWidth;
            }

            SaveFormSizeToRegistry(this.Width, this.Height);
        }

        private void SaveFormSizeToRegistry(int width, int height)
        {
            try 
            {
                Registry.SetValue(keyName, "FormSize", $"{width};{height}");
            }            
            catch(Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }

        /// <summary>
        /// "800;600" gives 800 by 600, and "800;abc" gives 800 by 340, since each part falls back
        /// on its own. A string without exactly two parts gives the minimum size. Saved values
        /// below the minimum are applied as they are, and any exception is ignored.
        /// </summary>
        private void ResizeForm(string savedFormDimensions)
        {
            try
            {
                if (savedFormDimensions.Length > 0 && !string.IsNullOrEmpty(savedFormDimensions))
                {
                    string[] dimensions = savedFormDimensions.Split(';');
                    if (dimensions.Length == 2)
                    {
                        string savedWidth = dimensions[0];
                        string savedHeight = dimensions[1];

                        if (!int.TryParse(savedWidth, out int formWidth))
                        {
                            formWidth = minimumWidth;
                        }
                        if (!int.TryParse(savedHeight, out int formHeight))
                        {
                            formHeight = minimumHeight;
                        }
                        
                        this.Width = formWidth;
                        this.Height = formHeight;
                    }
                    else 
                    {
                        this.Width = minimumWidth;
                        this.Height = minimumHeight;
                    }
                }
                else
                {
                    this.Width = minimumWidth;
                    this.Height = minimumHeight;
                }
            }
            catch { }
        }
        /// <summary>
        /// F1 opens the compiled help file for the SDK's current language at a fixed topic ID; any
        /// failure shows its message.
        /// </summary>
        private void frmReportViewer_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            try
            {
                string strHelpFile = string.Empty;
                string strLanguageCode = string.Empty;
                string path = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);

                Integrator objIntegrator = new Integrator();
                strLanguageCode = objIntegrator.LanguageCode;

                // For language code "en", this gives <assembly folder>\BIRES\HELP\en\Evdavia.chm.
                strHelpFile = string.Format(@"{0}\HELP\{1}\", path += @"\BIRES", strLanguageCode);

                Help.ShowHelp(this, strHelpFile + @"Evdavia.chm", HelpNavigator.TopicId, "645");
            }
            catch (Exception ex)
            {
                MessageBox.Show(ex.Message);
            }
        }
    }
}
