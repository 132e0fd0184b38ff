/*
 * Collects sign-on input on a tabbed dialog, hands it to an Integrator and then launches the one
 * tool chosen by eLaunchMode. Form1_Load builds the connection controls at run time and lets
 * ApplyWhiteLabelling decide which prompts and tabs apply. It then fills the controls from saved
 * settings, and when nothing needs entering it goes straight to OKClicked. OKClicked validates the
 * entries, copies them into the integrator, tests the database connection, launches the tool,
 * saves settings and exits the application. The flags loginPromptRequired, tenantPromptRequired
 * and autoConnPromptRequired are shared by every step, so ApplyWhiteLabelling must run before
 * settings are loaded or OK is handled.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;
using Evdavia.NET.Integration.SDK;
using System.IO;
using BISignOn;
using BISignOn.Properties;
using BISignOnExceptions;
using RALVORIX;
using Evdavia.NET.Integration.Interfaces;

namespace BISignOn
{
    public partial class frmSignOn : Form
    {

        // ============================================================
        // Constructors 
        // ============================================================

        public frmSignOn(Integrator ixmerixIntegrator, frmSignOn.eLaunchMode IxmerixLaunchMode, bool AutoConnectRequired)
        {
            // InitializeComponent must run first so the designer controls exist; the integrator
            // and the flags stored below are only read later, from Form1_Load onward.
            InitializeComponent();
            integrator = ixmerixIntegrator;
            LaunchMode = IxmerixLaunchMode;
            // Decides whether the database tab is kept, validated, copied into the integrator and
            // tested; it replaces the field's default of true.
            autoConnPromptRequired = AutoConnectRequired;

        }
        // ============================================================
        // Enum
        // ============================================================

        public enum eLaunchMode { eReportManager = 1, eAdminTool, eOlap, eSecurityManager, eViewer = 5, eCommunity, eLicManager = 7, eUpdateTool, eETLManager }

        // ============================================================
        // Enum
        // ============================================================

        // ============================================================
        // LaunchMode property (Get/Set) 
        // ============================================================

        public frmSignOn.eLaunchMode LaunchMode { get; set; }

        // ============================================================
        // LaunchMode property (Get/Set) 
        // ============================================================

        // ============================================================
        // Form events handling
        // ============================================================

        private void Form1_Load(object sender, EventArgs e)
        {

            // Any failure while building the form is shown and ends the application, except
            // settings loading, which has its own handler below.
            try
            {
                // Both captions are set again by ApplyWhiteLabelling, which gives the application
                // tab the SignOn text instead.
                this.tabDBConnect.Text = Resources.DatabaseDetails;
                this.tabAlcSignOn.Text = Resources.ApplicationDetails;

                // The database and application entry controls are ucDBConnection instances created
                // here rather than in the designer; appConn uses the same server, catalog, user
                // and password fields, with its server field captioned N/A.
                dbConn = new IXTABEX.ucDBConnection();
                dbConn.CatalogCaption = Resources.Database;

                appConn = new IXTABEX.ucDBConnection();
                appConn.ServerCaption = "N/A";

                ctrlOkCancel = new IXTABEX.ucOKCancel();
                ctrlOkCancel.Visible = true;

                // Places the OK/Cancel control near the bottom-right corner, measured from the
                // form's outer Height and Width, which include the border and caption.
                ctrlOkCancel.Top = Height - ctrlOkCancel.Height - 40;
                ctrlOkCancel.Left = Width - ctrlOkCancel.Width - 25;

                Controls.Add(ctrlOkCancel);

                // For some strange reason the ok cancel user control throws an error
                // if we hook into the OK Pressed event handler using the method namespace
                // i had to create a delegate and use the handle method as the argument

                ctrlOkCancel.OKPressed += new IXTABEX.ucOKCancel.OKPressedEventHandler(OKClicked);
                ctrlOkCancel.CancelPressed += new IXTABEX.ucOKCancel.CancelPressedEventHandler(CancelPressed);

                dbConn.Dock = System.Windows.Forms.DockStyle.Fill;
                dbConn.Visible = true;
                tabDBConnect.Controls.Add(dbConn);

                appConn.Top = 0;
                appConn.Left = 0;
                appConn.Width = tabAlcSignOn.Width;
                // Integer division gives the control the upper two thirds of the tab: for the
                // designer height of 343, 343 / 3 is 114, so the control is 228 high, which keeps
                // the hint label at y = 232 and the description box below it in view.
                appConn.Height = 2 * (tabAlcSignOn.Height / 3);
                appConn.Visible = true;
                tabAlcSignOn.Controls.Add(appConn);

                // Must come before LoadPreviosSettings, because it sets the login and tenant flags
                // that LoadUserCredentials checks and removes the tabs that do not apply.
                ApplyWhiteLabelling();

                handleCheckBoxes();

                // A failure while reading saved values is shown, but the form stays open with
                // whatever fields were filled before the failure.
                try
                {
                    LoadPreviosSettings();
                }
                catch (Exception ex)
                {
                    HandleError(ex);
                }


                CenterToScreen();

                // Selects the next control after the tab's first child, ignoring tab stops,
                // searching nested controls and wrapping at the end.
                tabDBConnect.SelectNextControl(tabDBConnect.Controls[0], true, false, true, true);

                // When there is nothing to enter, OK is handled at once, so the tool launches and
                // the application exits without the user acting.
                if (BypassSignOnScreen())
                {
                    OKClicked();
                }

            }
            catch (Exception ex)
            {
                // Exit is requested rather than only closing the form, so the whole message loop
                // ends once the error is acknowledged.
                HandleError(ex);

                Application.Exit();
            }
        }

        /// <summary>
        /// Shows both remember options and restores their state from the string flags that
        /// SaveUserSettings writes as "true" or "false".
        /// </summary>
        private void handleCheckBoxes()
        {

            chkSaveAppDetails.Visible = true;
            chkSaveDatabaseDetails.Visible = true;
            chkSaveAppDetails.Text = "Remember User Credentials";
            chkSaveDatabaseDetails.Text = "Remember Database Credentials";
            // Convert.ToBoolean accepts only "true" or "false" in any case, or null as false; any
            // other stored string throws, and the outer catch in Form1_Load reports it and exits.
            chkSaveAppDetails.Checked = Convert.ToBoolean(Properties.Settings.Default.AppSavePassword);
            chkSaveDatabaseDetails.Checked = Convert.ToBoolean(Properties.Settings.Default.DBSavePassword);

        }

        /// <summary>
        /// Reached from the OK button and from Form1_Load when the screen is bypassed. Required
        /// entries are checked in the order user, tenant, database; the first missing one is
        /// reported, its tab is selected and the method returns with the form still shown.
        /// </summary>
        private void OKClicked()
        {
            string strProductName = integrator.Specifics.WhiteLabelling.ProductName;

            // A user name is required only when ApplyWhiteLabelling found security on and the mode
            // is not the security manager.
            if (loginPromptRequired && appConn.UserID.Length <= 0)
            {
                MessageBox.Show(Resources.MsgEnterUser, strProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                appConn.Select();
                tabSignOn.SelectTab(tabAlcSignOn);
                return;
            }

            // A tenant is required only in the tenanting case where the code is typed rather than
            // taken from the database catalog.
            if (tenantPromptRequired && appConn.Catalog.Length <= 0)
            {
                MessageBox.Show(Resources.MsgEnterTenant, strProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                appConn.Select();
                tabSignOn.SelectTab(tabAlcSignOn);
                return;
            }

            // The catalog caption in this message comes from the database type, the same mapping
            // that captions the catalog field on the database tab.
            if (autoConnPromptRequired && dbConn.Catalog.Length <= 0)
            {
                MessageBox.Show(string.Format(Resources.MsgEnterDatabase, DBDetailSelectionMapper.MapCatalogAlias(integrator.Specifics.DatabaseSystemType)),
                    strProductName, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);

                dbConn.Select();
                tabSignOn.SelectTab(tabDBConnect);
                return;
            }

            // The form is hidden while connecting and launching; each catch below sets Visible
            // back to true so the user can correct the entries and press OK again.
            Hide();

            try
            {
                // for mas90 we need the company name to always be in uppercase...

                if (IsMAS90)
                {
                    dbConn.Catalog = StringLibrary.getFullUpperCase(dbConn.Catalog);
                }

                // The database tab's values reach the integrator only when that tab was shown;
                // otherwise the integrator keeps the connection details it already had.
                if (autoConnPromptRequired)
                {
                    integrator.DatabaseConnectionDetails.Server = dbConn.Server;
                    integrator.DatabaseConnectionDetails.Catalog = dbConn.Catalog;
                    integrator.DatabaseConnectionDetails.UserName = dbConn.UserID;
                    integrator.DatabaseConnectionDetails.Password = dbConn.Password;
                }

                // The tenant code comes from the first matching source:
                // StripUniqueSageFolderFromPath when IsSage50DatabaseType matches, the whole
                // catalog, the catalog with its file part stripped, or else the tenant typed on
                // the application tab. Only that last case reads appConn, in line with
                // ApplyWhiteLabelling, which prompts for a tenant only then.
                if (integrator.Specifics.FeautrueSupport.Tenanting)
                {
                    // OT: PRR167136_0565_v5 - BI Manager - Unable to Designate 'Linked' or 'Import' for Sage
                    // STB-01252: Sage: hateful 'Company=' parameter vs 'Tenant' discoveries for non-Tenant version
                    // Any local DB partition marker required should be part of the product variant dispatch code
                    if (DBDetailSelectionMapper.IsSage50DatabaseType(integrator.Specifics.DatabaseSystemType))
                    {
                        integrator.TenantCode = DBDetailSelectionMapper.StripUniqueSageFolderFromPath(dbConn.Catalog);
                    }
                    else if (integrator.Specifics.FeautrueSupport.TenantCodeTiedToDatabaseCatalog)
                    {
                        integrator.TenantCode = dbConn.Catalog;
                    }
                    else if (integrator.Specifics.FeautrueSupport.TenantCodeTiedToCatalogPath)
                    {
                        integrator.TenantCode = PathManipulation.StripFileFromPath(dbConn.Catalog);
                    }
                    else
                    {
                        integrator.TenantCode = appConn.Catalog;
                    }
                }

                // Without a login prompt the user is set to a fixed placeholder name, and the
                // password is left as the integrator already had it.
                if (loginPromptRequired)
                {
                    integrator.SystemUser.User = appConn.UserID;
                    integrator.SystemUser.Password = appConn.Password;
                }
                else
                {
                    integrator.SystemUser.User = "NO_USER";
                }

                // validate ole db inputs            
                if (autoConnPromptRequired)
                {
                    validateDBIntputs();
                }

                string strErr = "";

                // The connection test runs after validateDBIntputs, so path errors are reported
                // before any connection attempt; a failure text is deduplicated and thrown into
                // the catches below.
                if (autoConnPromptRequired)
                {
                    if (!integrator.Launcher.TestIntegratedDatabaseConnect(ref strErr))
                    {
                        // STB-01095: stop the double error messages.
                        strErr = RemoveDuplicateText(strErr);
                        throw new ExConnectFailed(strErr);
                    }
                }

                integrator.Launcher.NoPasswordAutoGet = true;

                //OT:PRR167136_0156_v5.3 - BI Manager - changed all launching app code to use executing dll in current executing folder. 
                if (LaunchMode == frmSignOn.eLaunchMode.eReportManager)
                {
                    // Each launch mode maps to one launcher call.
                    integrator.Launcher.LaunchReportManager();
                }
                else if (LaunchMode == frmSignOn.eLaunchMode.eAdminTool)
                {
                    // do not licence check for a specific isntance here through func delegate
                    // allow admin to launch even if unlicensed for instance, as gets us back to unlicensed condition 
                    // that we're trying to recover from - stb01099
                    if (integrator.AdminToolLicense())
                    {
                        integrator.Launcher.LaunchAdministratorTool();
                    }
                    else
                    {
                        MessageBox.Show(string.Format("You are not licensed to use the {0} module", integrator.Specifics.WhiteLabelling.AdministratorAlias),
                            "No license", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }
                }
                else if (LaunchMode == frmSignOn.eLaunchMode.eOlap)
                {
                    integrator.Launcher.LaunchOLAPManager();
                }
                else if (LaunchMode == frmSignOn.eLaunchMode.eSecurityManager)
                {
                    if (IsMAS90)
                    {
                        // When IsMAS90 is true a fourth, fixed string argument is added; the first
                        // three arguments are the same in both calls.
                        integrator.Launcher.LaunchSecurityManager(false, integrator.Specifics.FeautrueSupport.ManuallyAddUsers, true, "MAS90");
                    }
                    else
                    {
                        integrator.Launcher.LaunchSecurityManager(false, integrator.Specifics.FeautrueSupport.ManuallyAddUsers, true);
                    }
                }
                else if (LaunchMode == eLaunchMode.eViewer)
                {
                    integrator.Launcher.LaunchViewer();
                }
                else if (LaunchMode == eLaunchMode.eCommunity)
                {
                    integrator.Launcher.LaunchCommunity();
                }
                else if (LaunchMode == eLaunchMode.eETLManager)
                {
                    integrator.Launcher.LaunchETLManager();
                }
                else if (LaunchMode == eLaunchMode.eLicManager)
                {
                    integrator.Launcher.LaunchLicenseManager();
                }

                // Settings are saved only after the launch step returns without throwing, so a
                // failed attempt leaves the stored values unchanged.
                SaveUserSettings();

                Application.Exit();

            }
            catch (ExBISignOnException Ex)
            {
                // The title depends on IsMAS90, and the message is the exception's own text, such
                // as the deduplicated connection error.
                MessageBox.Show(Ex.Message, IsMAS90 ? Resources.MAS90InvalidCompany : BISignOn.Properties.Resources.MsgConnectFailedTitle,
                                MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                Visible = true;
            }
            catch (Exception ex)
            {

                HandleError(ex);

                Visible = true;
            }
        }

        /// <summary>
        /// STB-01095
        /// </summary>
        private string RemoveDuplicateText(string strErr)
        {
            // Handles an error text that holds the same message twice with two separator
            // characters between the copies. For a 16-character text made of "Failed.", two
            // separator characters and "Failed." again, the first part is Substring(0, 7) and the
            // second is Substring(9); both are "Failed.", so "Failed." is returned.
            string result = strErr;

            try
            {
                // Any other shape leaves the text unchanged: unequal parts, lengths of 3 or less
                // where the first part is empty, and a null input, whose exception is swallowed by
                // the empty catch so null is returned.
                int length = strErr.Length;
                if (length > 1)
                {
                    var strPart1 = strErr.Substring(0, length / 2 - 1);
                    var strPart2 = strErr.Substring(length / 2 + 1);

                    if (!string.IsNullOrEmpty(strPart1) && strPart1.Equals(strPart2))
                    {
                        result = strPart1;
                    }
                }
            }
            catch (Exception)
            {
            }

            return result;
        }


        /// <summary>
        /// Server and catalog are always stored, while the user and the encrypted password are kept
        /// or blanked according to the remember check boxes.
        /// </summary>
        private void SaveUserSettings()
        {

            Properties.Settings.Default.DBServer = dbConn.Server;
            Properties.Settings.Default.DBCatalog = dbConn.Catalog;

            if (chkSaveDatabaseDetails.Checked)
            {
                Properties.Settings.Default.DBSavePassword = "true";
                Properties.Settings.Default.DBUser = dbConn.UserID;
                // The ENCRYPT: prefix is what LoadDatabaseDetails and LoadUserCredentials look for
                // when deciding whether to decrypt.
                Properties.Settings.Default.DBPassword = "ENCRYPT:" + StringEncrypter.EncryptString(dbConn.Password);
            }
            else
            {
                Properties.Settings.Default.DBSavePassword = "false";
                Properties.Settings.Default.DBUser = "";
                Properties.Settings.Default.DBPassword = "";
            }

            // When no login prompt was shown but the box is checked, neither branch runs, and the
            // application user and password stored earlier stay as they were.
            if (loginPromptRequired && chkSaveAppDetails.Checked)
            {
                Properties.Settings.Default.AppSavePassword = "true";
                Properties.Settings.Default.AppUSer = appConn.UserID;
                Properties.Settings.Default.AppPassword = "ENCRYPT:" + StringEncrypter.EncryptString(appConn.Password);
            }
            else if (!chkSaveAppDetails.Checked)
            {
                Properties.Settings.Default.AppSavePassword = "false";
                Properties.Settings.Default.AppUSer = "";
                Properties.Settings.Default.AppPassword = "";
            }

            // The tenant is stored only when it was prompted for, so that LoadUserCredentials can
            // restore it on the next start.
            if (tenantPromptRequired)
            {
                Properties.Settings.Default.AppTenant = appConn.Catalog;
            }

            // Mono's settings provider saves a setting never assigned as blank, which the next
            // start can't read as a Boolean: the kept flag is assigned as it stands.
            Properties.Settings.Default.AppSavePassword = Properties.Settings.Default.AppSavePassword;


            // None of the assignments above is persisted until Save is called.
            BISignOn.Properties.Settings.Default.Save();

        }

        /// <summary>
        /// Runs its checks only for the FileAdd server method; other methods get no local checks
        /// here. The server field is treated as a directory: a blank value gives ExPathMandatory
        /// with the mapped server caption, a missing directory gives ExPathDoesNotExist, and any
        /// error from the launcher's own validation is rewrapped as
        /// ExBridgeComponentValidationMessage, keeping its message.
        /// </summary>
        private void validateDBIntputs()
        {
            // if server add method is file add, check for directory existance...

            if (dbConn.ServerAddMethod == IXTABEX.DBAddFlagsEnum.FileAdd)
            {
                // Whitespace-only input counts as blank because of Trim.
                if (dbConn.Server.Trim().Length == 0)
                {
                    throw new ExPathMandatory(DBDetailSelectionMapper.MapServerAlias(integrator.Specifics.DatabaseSystemType));
                }
                
                if (!Directory.Exists(dbConn.Server))
                {
                    throw new ExPathDoesNotExist(dbConn.Server);
                }

                try
                {
                    integrator.Launcher.ValidateConnectDetails(dbConn.Server, dbConn.Catalog, dbConn.UserID, dbConn.Password);
                }
                catch (Exception ex)
                {
                    throw new ExBridgeComponentValidationMessage(ex.Message);
                }
            }
        }

        /// <summary>
        /// Exits without saving settings or changing the integrator.
        /// </summary>
        private void CancelPressed()
        {
            Application.Exit();
        }

        /// <summary>
        /// Sets the captions and hint texts, then derives loginPromptRequired and
        /// tenantPromptRequired, marks unused fields N/A and removes tabs that do not apply. It
        /// also configures the database control for the integrator's database type and, when the
        /// feature allows it, adds the repository folder picker.
        /// </summary>
        private void ApplyWhiteLabelling()
        {

            Text = Resources.SignOn + " - " + integrator.Specifics.WhiteLabelling.ProductName;

            if (IsMAS90)
            {
                tabAlcSignOn.Text = Resources.SignOn;
                tabDBConnect.Text = Resources.DatabaseDetails;

                txtAppdesc.Visible = true;
                txtDbDesc.Visible = true;
                txtRepositoryDesc.Visible = true;

                txtAppdesc.Text = Resources.MsgMAS90AppDesc;
                txtDbDesc.Text = Resources.MsgMAS90DBDesc;
                txtRepositoryDesc.Text = Resources.MsgMAS90RepDesc;
            }
            else
            {
                tabAlcSignOn.Text = Resources.SignOn;
                tabDBConnect.Text = Resources.DatabaseDetails;

                txtAppdesc.Visible = true;
                txtDbDesc.Visible = true;
                txtRepositoryDesc.Visible = true;

                txtAppdesc.Text = string.Format(Resources.MsgSignOnAppDesc, integrator.Specifics.WhiteLabelling.ProductName);
                txtDbDesc.Text = string.Format(Resources.MsgSignOnDBDesc, integrator.Specifics.WhiteLabelling.IntegratedProductName);
                txtRepositoryDesc.Text = Resources.MsgSignOnRepDesc;
            }

            // Each Hint label shows only when its description box has text, so an empty resource
            // string leaves just an empty box.
            lblHintAppDesc.Visible = txtAppdesc.Text.Length > 0;
            lblHintDBDesc.Visible = txtDbDesc.Text.Length > 0;
            lblHintReposDesc.Visible = txtRepositoryDesc.Text.Length > 0;

            // This caption is overwritten with N/A further down when no login prompt applies.
            appConn.UserAlias = integrator.Specifics.WhiteLabelling.ProductName + " " + Resources.UserName;

            // meta does not exist... dont prompt for security
            // metadata check seems to be a daddy of all exceptions when trying to connect to a non existent v7 datbase
            if (integrator.MetaDataExists)
            {
                // The security manager mode never asks for a login here, even with security on.
                loginPromptRequired = integrator.IsSecurityOn && LaunchMode != eLaunchMode.eSecurityManager;
            }
            else
            {
                loginPromptRequired = false;
            }

            // A tenant is typed only when tenanting is on and the code is not derived from the
            // database catalog; OKClicked uses the same rule when it falls back to
            // appConn.Catalog.
            if (integrator.Specifics.FeautrueSupport.Tenanting && !integrator.Specifics.FeautrueSupport.TenantCodeTiedToCatalogPath
                && !integrator.Specifics.FeautrueSupport.TenantCodeTiedToDatabaseCatalog)
            {
                tenantPromptRequired = true;
            }
            else
            {
                tenantPromptRequired = false;
            }

            if (!tenantPromptRequired)
            {
                appConn.CatalogCaption = "N/A";
            }

            if (!loginPromptRequired)
            {
                appConn.UserAlias = "N/A";
                appConn.PasswordAlias = "N/A";
            }

            // With neither user nor tenant needed, the application tab is removed; with the
            // database prompt off, the database tab goes as well, and BypassSignOnScreen can then
            // skip the form when a repository path is set.
            if (!loginPromptRequired && !tenantPromptRequired)
            {
                tabSignOn.TabPages.Remove(tabAlcSignOn);
            }

            if (!autoConnPromptRequired)
            {
                tabSignOn.TabPages.Remove(tabDBConnect);
            }

            // Builds the window icon from the white-label image with white made transparent; any
            // failure, such as a missing or unreadable file, keeps the designer icon.
            try
            {
                Bitmap logo = new Bitmap(integrator.Specifics.WhiteLabelling.AppIcon);
                logo.MakeTransparent(Color.White);
                Icon ico = Icon.FromHandle(logo.GetHicon());
                this.Icon = ico;
            }
            catch (Exception)
            {
                // ignore exception
            }

            // The add methods must be set before the caption check below, which reads
            // ServerAddMethod.
            dbConn.CatalogAddMethod = DBDetailSelectionMapper.MapCatalogAddMethod(integrator.Specifics.DatabaseSystemType);
            dbConn.ServerAddMethod = DBDetailSelectionMapper.MapServerAddMethod(integrator.Specifics.DatabaseSystemType);

            // hide server label if it has no valid value - we have made it an enum parameter so that apart from sql server and 
            // file database the server parameter isnt important...
            if (dbConn.ServerAddMethod == (IXTABEX.DBAddFlagsEnum)(-1))
            {
                dbConn.ServerCaption = "N/A";
            }
            else
            {
                dbConn.ServerCaption = DBDetailSelectionMapper.MapServerAlias(integrator.Specifics.DatabaseSystemType);
            }

            dbConn.CatalogCaption = DBDetailSelectionMapper.MapCatalogAlias(integrator.Specifics.DatabaseSystemType);

            // This condition is the exact negation of tenantPromptRequired, so the catalog field
            // is captioned N/A in precisely the cases where no tenant is asked for, and otherwise
            // takes free text.
            if (!integrator.Specifics.FeautrueSupport.Tenanting || integrator.Specifics.FeautrueSupport.TenantCodeTiedToDatabaseCatalog
                || integrator.Specifics.FeautrueSupport.TenantCodeTiedToCatalogPath)
            {
                appConn.CatalogAddMethod = (IXTABEX.DBAddFlagsEnum)(-1);
                appConn.CatalogCaption = "N/A";
            }
            else
            {
                appConn.CatalogCaption = integrator.Specifics.WhiteLabelling.IntegratedProductName + " " + Resources.CaptionCompany;
                appConn.CatalogAddMethod = IXTABEX.DBAddFlagsEnum.TextAdd;
            }

            // The repository picker exists only with this feature; BypassSignOnScreen reads its
            // value when it exists and otherwise falls back to the integrator's repository path.
            if (integrator.Specifics.FeautrueSupport.ChangeRepositoryLocation)
            {
                ucRepos = new ucALEnterText(Resources.RepositoryFolder);
                this.tabRepository.Controls.Add(ucRepos);
                ucRepos.Visible = true;
                ucRepos.Left = 5;
                ucRepos.Top = 0;
                // At the designer tab width of 421 the text control is 386 wide; the 30-wide
                // button is aligned to its right edge at 5 + 386 - 30 = 361 and fills the lower
                // half of its height.
                ucRepos.Width = this.tabRepository.Width - 35;
                ucRepos.BringToFront();
                ucRepos.Value = integrator.Specifics.Repository.Path;

                originalReposPath = ucRepos.Value.ToString();

                btnRepos = new Button();
                tabRepository.Controls.Add(btnRepos);
                btnRepos.Height = ucRepos.Height / 2;
                btnRepos.Width = 30;
                btnRepos.Top = ucRepos.Top + ucRepos.Height / 2;
                btnRepos.Left = ucRepos.Left + ucRepos.Width - btnRepos.Width;
                btnRepos.Text = "...";

                ToolTip tt = new ToolTip();
                tt.SetToolTip(btnRepos, Resources.ChangeReposFolderToolTip);

                btnRepos.BringToFront();
                btnRepos.Visible = true;
                btnRepos.Click += new EventHandler(btnRepos_Click);
            }
        }

        private string originalReposPath = "";

        /// <summary>
        /// An exception in LoadDatabaseDetails skips LoadUserCredentials; Form1_Load reports it and
        /// carries on opening the form.
        /// </summary>
        private void LoadPreviosSettings()
        {
            LoadDatabaseDetails();

            LoadUserCredentials();
        }

        /// <summary>
        /// Shared error display, used for every unexpected exception in this form; it shows only
        /// the exception message.
        /// </summary>
        private void HandleError(Exception ex)
        {
            MessageBox.Show(ex.Message, Resources.ErrorMsgTitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
        }

        private Button btnRepos;



        /// <summary>
        /// Reads the repository path back from the integrator after ChangeRepository so the text
        /// control shows the current value; on error the message is shown and the previous text
        /// stays.
        /// </summary>
        private void btnRepos_Click(object sender, EventArgs e)
        {
            try
            {
                integrator.Specifics.FeautrueSupport.ChangeRepository();
                ucRepos.Value = integrator.Specifics.Repository.Path;
            }
            catch (Exception ex)
            {
                HandleError(ex);
            }
        }

        /// <summary>
        /// Fills the database tab from saved settings, assigning each value to the control even
        /// when it is empty.
        /// </summary>
        private void LoadDatabaseDetails()
        {
            string strPassword = "";

            dbConn.Server = Properties.Settings.Default.DBServer;
            dbConn.Catalog = Properties.Settings.Default.DBCatalog;
            dbConn.UserID = Properties.Settings.Default.DBUser;
            strPassword = Properties.Settings.Default.DBPassword;

            if (strPassword.Length > 0)
            {
                // A password carrying the 8-character ENCRYPT: prefix written by SaveUserSettings
                // is decrypted from the text after it; the return keeps the raw string from
                // replacing the decrypted value.
                if (strPassword.Substring(0, 8) == "ENCRYPT:")
                {
                    dbConn.Password = StringEncrypter.DecryptString(strPassword.Substring(8));
                    return;
                }

                dbConn.Password = strPassword;
            }
        }

        /// <summary>
        /// Tenant and user are restored only for prompts that ApplyWhiteLabelling enabled; an empty
        /// stored tenant becomes DEFAULT.
        /// </summary>
        private void LoadUserCredentials()
        {

            string strPassword = "";

            if (tenantPromptRequired)
            {
                if (Properties.Settings.Default.AppTenant.Length <= 0)
                {
                    appConn.Catalog = "DEFAULT";
                }
                else
                {
                    appConn.Catalog = Properties.Settings.Default.AppTenant;
                }
            }


            if (loginPromptRequired)
            {
                appConn.UserID = Properties.Settings.Default.AppUSer;
                strPassword = Properties.Settings.Default.AppPassword;
            }



            // strPassword stays empty when no login is prompted, so no password is loaded in that
            // case.
            if (strPassword.Length > 0)
            {
                if (strPassword.Substring(0, 8) == "ENCRYPT:")
                {
                    appConn.Password = StringEncrypter.DecryptString(strPassword.Substring(8));
                    return;
                }

                appConn.Password = strPassword;
            }

        }
        private IXTABEX.ucOKCancel ctrlOkCancel;

        /// <summary>
        /// Set by ApplyWhiteLabelling and read when credentials are loaded, when OK is handled,
        /// when settings are saved and in the bypass check.
        /// </summary>
        private bool loginPromptRequired;
        private bool tenantPromptRequired;
        /// <summary>
        /// Defaults to true; the constructor overwrites it with the caller's AutoConnectRequired.
        /// </summary>
        private bool autoConnPromptRequired = true;

        private IXTABEX.ucDBConnection dbConn;
        private IXTABEX.ucDBConnection appConn;
        private Integrator integrator;
        private ucALEnterText ucRepos;

        /// <summary>
        /// Returns true only when no prompt of any kind applies and the repository path text is
        /// non-empty; ucRepos is preferred because it exists only when the path can be changed.
        /// </summary>
        private bool BypassSignOnScreen()
        {
            // if there are no config lines required and the repo path is valid,
            // bypass the signon screen

            if (
                !autoConnPromptRequired &&
                !loginPromptRequired && !tenantPromptRequired &&
                (ucRepos != null ? ucRepos.Value.ToString() : Convert.ToString(integrator.Specifics.Repository.Path)).Length > 0)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Determines if the wrapper is on a MAS90 DB.
        /// </summary>
        public bool IsMAS90
        {
            // Matches case-insensitively by lower-casing the white-label product name and
            // comparing it with a fixed literal.
            get
            {
                return integrator.Specifics.WhiteLabelling.ProductName.ToLower() == "sage mas 90 and 200 intelligence";
            }
            set { _isMAS90 = value; }
        }

        private bool _isMAS90 = false;

    }
}
