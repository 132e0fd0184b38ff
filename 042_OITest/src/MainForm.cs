/*
 * Lets the user enter a company code of up to three upper-case characters; Test stays disabled
 * while the box is empty, and F1 opens HelpForm modally. On Test, the handler checks that the
 * program runs from a folder named home inside one named mas90. It then opens a PvxDynamic session
 * and logs on, prompting through LogonForm when needed, and sets company, module, date and program
 * in that order. Finally it shows the main table and key columns of a GL_Account_bus object.
 * Failures show a message box and return early, and nested using blocks dispose the objects in
 * reverse order of creation.
 */
using System;
using System.Drawing;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace OITest
{
    public partial class MainForm : Form
    {
        /// <summary>
        /// True only while the help dialog is open, so OnHelp returns at once instead of opening a
        /// second one.
        /// </summary>
        private bool _helpShowing;

        public MainForm()
        {
            InitializeComponent();
        }

        private void OnMainFormLoad(object sender, EventArgs e)
        {
            Rectangle rect = ClientRectangle;
            // Centres horizontally, replacing the designer's Left of 60; with a client width of
            // 266 and a box width of 124, Left becomes (266 - 124) / 2 = 71.
            txtCompany.Left = (rect.Width - txtCompany.Width) / 2;
            btnTest.Left = (rect.Width - btnTest.Width) / 2;
        }

        private void OnCompanyTextChanged(object sender, EventArgs e)
        {
            // Re-evaluated on every edit, so clearing the box disables Test again.
            btnTest.Enabled = String.IsNullOrEmpty(txtCompany.Text) == false;
        }

        private void OnHelp(object sender, HelpEventArgs hlpevent)
        {
            if (_helpShowing)
            {
                return;
            }
            try
            {
                _helpShowing = true;
                // The finally block clears the flag even if the dialog throws.
                using (HelpForm frm = new HelpForm()) frm.ShowDialog();
            }
            finally
            {
                _helpShowing = false;
            }
        }

        private void OnTestClicked(object sender, EventArgs e)
        {
            //check that the home directory is correct
            string assemblyPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
            // Eight digits of year, month and day, later passed to nSetDate for G/L.
            string period = DateTime.Now.ToString("yyyyMMdd");
            // Splits on backslash only; "C:\X\MAS90\Home" gives last segment "Home" and the one
            // before it "MAS90", which passes because the comparison ignores case, and the Length
            // check keeps the indexes in range.
            string[] sa = assemblyPath.Split('\\');
            if (sa.Length < 2 || String.Equals(sa[sa.Length - 1], "home", StringComparison.OrdinalIgnoreCase) == false ||
                String.Equals(sa[sa.Length - 2], "mas90", StringComparison.OrdinalIgnoreCase) == false)
            {
                MessageBox.Show("This utility must be run from the Sage 100 home directory.", "Object Interface Test", MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation);
                return;
            }

            try
            {
                //create a proco session
                dynamic session = new PvxDynamic("ProvideX.Script");
                using (session)
                {
                    // The session is initialised with the same directory that was just validated.
                    session.Init(assemblyPath);
                    dynamic pcSession = session.NewObject("SY_Session");
                    using (pcSession)
                    {
                        //logon
                        int iRetVal = pcSession.nLogon();
                        // A zero result leads to the LogonForm prompt; any other value skips it.
                        if (iRetVal == 0)
                        {
                            using (LogonForm frm = new LogonForm())
                            {
                                bool exit = false;
                                // Re-prompts while the user presses OK and nSetUser returns 0; a
                                // nonzero result breaks out with exit set, while Cancel leaves
                                // exit false and returns.
                                while (frm.ShowDialog() == DialogResult.OK)
                                {
                                    iRetVal = pcSession.nSetUser(frm.UserName ?? String.Empty, frm.Password ?? String.Empty);
                                    if (iRetVal != 0)
                                    {
                                        exit = true;
                                        break;
                                    }
                                }
                                if (exit == false)
                                {
                                    return;
                                }
                            }
                        }

                        //set the company
                        iRetVal = pcSession.nSetCompany(txtCompany.Text);
                        if (iRetVal == 0)
                        {
                            MessageBox.Show("Set Company Failed - Did you enable external access in Company Maintenance?", "Object Interface Test",
                                MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            return;
                        }

                        //set the module
                        iRetVal = pcSession.nSetModule("G/L");
                        // The date is set only when nSetModule returns 0, and the error is shown
                        // only if nSetDate also returns 0.
                        if (iRetVal == 0)
                        {
                            iRetVal = pcSession.nSetDate("G/L", period);
                            if (iRetVal == 0)
                            {
                                string msg = String.Format("Set Module Failed - {0}", (string) pcSession.sLastErrorMsg);
                                MessageBox.Show(msg, "Object Interface Test", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                                return;
                            }
                        }

                        //lookup the proper business class
                        iRetVal = pcSession.nSetProgram(pcSession.nLookupTask("GL_Account_ui"));
                        if (iRetVal == 0)
                        {
                            string msg = String.Format("Set Program Failed - {0}", (string) pcSession.sLastErrorMsg);
                            MessageBox.Show(msg, "Object Interface Test", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                            return;
                        }

                        //test the main table name and key
                        dynamic pcGlAcct = session.NewObject("GL_Account_bus", pcSession);
                        using (pcGlAcct)
                        {
                            string MainTable = pcGlAcct.sGetTable("MAIN");
                            // Read as a member with no call parentheses.
                            string KeyColumns = pcGlAcct.sGetKeyColumns;
                            string TestValues = String.Format("Object interface key working correctly.\r\n\r\nGL Account Main Table: {0}\r\nGL Account Key Columns: {1}",
                                MainTable, KeyColumns);
                            MessageBox.Show(TestValues, "Object Interface Test", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // Any exception, including dynamic binding failures, ends here after the using
                // blocks have disposed what was created.
                MessageBox.Show(String.Format("Unexpected error - {0}", ex.Message), "Object Interface Test", MessageBoxButtons.OK,
                    MessageBoxIcon.Exclamation);
            }
        }
    }
}
