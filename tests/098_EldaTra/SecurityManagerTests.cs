using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Threading;
using System.Windows.Forms;
using EldaTra;
using FENVELIN.Tests;
using Xunit;

namespace EldaTra.Tests
{
    // The security manager as the launcher starts it for a tenant, on a fresh repository holding
    // its master row, two containers and three reports. Its input and message boxes are answered
    // from a queue: text for an input box (null cancels it), a message box is closed with Yes/OK
    // and its title kept.
    public class SecurityManagerTests : IDisposable
    {
        readonly Repository repo = new Repository();
        readonly FENVELIN.CData data;
        readonly Queue<string> answers = new Queue<string>();
        readonly List<string> boxes = new List<string>();
        readonly System.Windows.Forms.Timer answerer = new System.Windows.Forms.Timer { Interval = 50 };
        FmMain form;

        public SecurityManagerTests()
        {
            data = new FENVELIN.CData(repo.ConnectionString);
            data.ExecTransaction("insert or replace into master (id, security_on, security_paradigm, pswd) values (1, 0, 0, 'pswd')");
            data.ExecTransaction("insert into container (id, name) values (10, 'Sales lines'), (20, 'Stock')");
            data.ExecTransaction("insert into report (id, name) values (1, 'Zeta'), (2, 'Alpha'), (3, 'Mid')");
            data.ExecTransaction("insert into report_entity (report_id, entity_id, report_entity_type_id) values (1, 10, 1), (2, 20, 1), (3, 10, 9)");
            Main.gStrRepository = repo.File;
            Main.gStrAppCore = "ALLARIXBI60";
            Main.gStrTenantCode = "DEFAULT";
            My.MySettings.Default.ReportSortField = 0;
            My.MySettings.Default.ReportSortDesc = 0;
            answerer.Tick += (s, e) =>
            {
                foreach (Form open in Application.OpenForms.Cast<Form>().ToList())
                {
                    if (!open.Modal) continue;
                    TextBox box = open.Controls.OfType<TextBox>().FirstOrDefault();
                    if (box == null) { boxes.Add(open.Text); open.DialogResult = DialogResult.Yes; }
                    else if ((box.Text = answers.Dequeue()) == null) open.DialogResult = DialogResult.Cancel;
                    else open.DialogResult = DialogResult.OK;
                }
            };
            answerer.Start();
        }

        public void Dispose()
        {
            answerer.Dispose();
            form?.gFmLoadingPanel.Dispose();
            form?.Dispose();
            repo.Dispose();
        }

        long Count(string sql) => Convert.ToInt64(repo.Scalar(sql));

        static void Pump(Func<bool> done)
        {
            for (int i = 0; i < 1000 && !done(); i++) { Application.DoEvents(); Thread.Sleep(10); }
            Assert.True(done());
        }

        // Shows the form and waits for its loading thread and the timer that selects the first role.
        FmMain Loaded()
        {
            form = new FmMain();
            form.Show();
            Pump(() => !form.TimerMain.Enabled);
            return form;
        }

        void Select(string role) => form.treeRoles.SelectedNode = form.treeRoles.Nodes.Cast<TreeNode>().Single(n => n.Text == role);

        void Click(Button button, params string[] texts)
        {
            foreach (string text in texts) answers.Enqueue(text);
            button.PerformClick();
        }

        // A click as the user makes it: on this host setting Checked raises no CheckStateChanged.
        static void UserClick(Control control) => typeof(Control).GetMethod("OnClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(control, new object[] { EventArgs.Empty });

        string[] Reports() => form.lstReports.Items.Cast<object>().Select(o => o.ToString()).ToArray();

        [Fact]
        public void AddingARoleSavesItForTheTenantAndSelectsIt()
        {
            Loaded();
            Click(form.btnAddRole, "Sales");

            Assert.Equal(new[] { "Administrators", "Users", "Sales" }, form.treeRoles.Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Equal("Sales", form.treeRoles.SelectedNode.Text);
            Assert.Equal(1L, Count("select count(*) from role join tenant_roles on role.id = tenant_roles.role_id join tenant on tenant.id = tenant_roles.tenant_id where role.name = 'Sales' and tenant.code = 'DEFAULT'"));
            Assert.Empty(boxes);
        }

        [Theory]
        [InlineData("sales")]
        [InlineData("Users")]
        [InlineData("A role name that runs on well past the fifty characters")]
        public void ATakenSystemOrOverlongRoleNameIsRefused(string name)
        {
            Loaded();
            Click(form.btnAddRole, "Sales");
            Click(form.btnAddRole, name);

            Assert.Equal(new[] { "Invalid Role" }, boxes);
            Assert.Equal(3L, Count("select count(*) from role"));
            Assert.Equal(3, form.treeRoles.Nodes.Count);
        }

        [Fact]
        public void AddingUsersListsThemForTheTenant()
        {
            Loaded();
            Click(form.btnAddUser, "ann", "pw1");
            Click(form.btnAddUser, "bob", "");

            Assert.Equal(new object[] { "ann", "bob" }, form.lstUsers.Items.Cast<object>());
            Assert.Equal("pw1", repo.Scalar("select pswd from accesor where name = 'ann'"));
            Assert.Equal(2L, Count("select count(*) from tenant_accesors"));
        }

        [Fact]
        public void CancellingThePasswordAddsNoUser()
        {
            Loaded();
            Click(form.btnAddUser, "ann", null);

            Assert.Empty(form.lstUsers.Items);
            Assert.Equal(0L, Count("select count(*) from accesor"));
        }

        [Fact]
        public void CheckingAUserAssignsItToTheRoleAndUncheckingRemovesIt()
        {
            Loaded();
            Click(form.btnAddUser, "ann", "pw1");
            Click(form.btnAddUser, "bob", "pw2");
            Click(form.btnAddRole, "Sales");

            form.lstUsers.SetItemChecked(1, true);
            Assert.Equal("Sales - bob", repo.Scalar("select role_assign.name from role_assign join accesor on accesor.id = role_assign.accesor_id join role on role.id = role_assign.role_id where accesor.name = 'bob' and role.name = 'Sales'"));

            Select("Users");
            Select("Sales");
            Assert.Equal(new object[] { "bob" }, form.lstUsers.CheckedItems.Cast<object>());

            form.lstUsers.SetItemChecked(1, false);
            Assert.Equal(0L, Count("select count(*) from role_assign"));
        }

        [Fact]
        public void SwitchingSecurityOnAndOffIsSaved()
        {
            Loaded();
            UserClick(form.chkSecurityOn);
            Assert.Equal(1L, Count("select security_on from master where id = 1"));

            UserClick(form.chkSecurityOn);
            Assert.Equal(0L, Count("select security_on from master where id = 1"));
        }

        [Fact]
        public void WithSecurityOnTheMasterPasswordIsAskedAgainUntilRight()
        {
            data.ExecTransaction("update master set security_on = 1");
            answers.Enqueue("wrong");
            answers.Enqueue("pswd");
            Loaded();

            Assert.Equal(new[] { "Security Manager" }, boxes);
            Assert.Empty(answers);
            Assert.True(form.chkSecurityOn.Checked);
        }

        // A role given the first report's Use and Edit entries, but no Edit Template entry.
        [Fact]
        public void AReportWithOnlyOneEditEntryLoadsChecked()
        {
            Loaded();
            data.ExecTransaction("insert into ace (acl_id, role_id) select acl.id, role.id from acl, role where acl.object_id = 1 and acl.object_type_id = 6 and acl.function_id in (10107, 10103) and role.name = 'Users'");
            Select("Users");

            Assert.Empty(boxes);
            Assert.Equal(new[] { 0 }, form.lstReports.CheckedIndices.Cast<int>());
        }

        [Theory]
        [InlineData("rbSortName", "Alpha|Mid|Zeta", 1, 0)]
        [InlineData("rbSortDesc", "[3] Mid|[2] Alpha|[1] Zeta", 0, 1)]
        public void EachSortButtonReordersTheReportsAndKeepsTheSort(string button, string order, int field, int desc)
        {
            Loaded();
            Select("Users");
            form.TabControlMain.SelectedTab = form.tabReports;

            ((RadioButton)typeof(FmMain).GetProperty(button, BindingFlags.NonPublic | BindingFlags.Instance).GetValue(form)).PerformClick();

            Assert.Equal(order, string.Join("|", Reports()));
            Assert.Equal(field, My.MySettings.Default.ReportSortField);
            Assert.Equal(desc, My.MySettings.Default.ReportSortDesc);
        }

        [Fact]
        public void TheSavedSortIsSetAtStartAndIdAscendingComesBack()
        {
            My.MySettings.Default.ReportSortField = 1;
            My.MySettings.Default.ReportSortDesc = 1;
            Loaded();
            Assert.True(form.rbSortName.Checked && form.rbSortDesc.Checked);
            Assert.Equal(new[] { "Zeta", "Mid", "Alpha" }, Reports());

            Select("Users");
            form.TabControlMain.SelectedTab = form.tabReports;
            form.rbSortId.PerformClick();
            form.rbSortAsc.PerformClick();

            Assert.Equal(new[] { "[1] Zeta", "[2] Alpha", "[3] Mid" }, Reports());
            Assert.Equal(0, My.MySettings.Default.ReportSortField + My.MySettings.Default.ReportSortDesc);
        }

        [DllImport("libc")] static extern int readlink(string path, byte[] buf, int size);

        // The files this process holds open on the repository, as the system lists them.
        int OpenOnRepository() => System.IO.Directory.GetFiles("/proc/self/fd").Count(fd =>
        {
            var buf = new byte[4096];
            int n = readlink(fd, buf, buf.Length);
            return n > 0 && System.Text.Encoding.UTF8.GetString(buf, 0, n) == repo.File;
        });

        [Fact]
        public void LoadingTheTenantsRoleTreeLeavesNoConnectionOpen()
        {
            data.ExecTransaction("insert into tenant (id, code) values (1, 'DEFAULT')");
            data.ExecTransaction("insert into role (id, name, access_mode, object_access_mode, admint_access_mode, admint_object_access_mode) values (5, 'Sales', 0, 0, 0, 0)");
            data.ExecTransaction("insert into tenant_roles (tenant_id, role_id) values (1, 5)");
            form = new FmMain();
            int open = OpenOnRepository();
            typeof(FmMain).GetMethod("LoadRoleTree", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null);

            Assert.Equal(new[] { "Sales" }, form.treeRoles.Nodes.Cast<TreeNode>().Select(n => n.Text));
            Assert.Equal(open, OpenOnRepository());
        }

        // Outside the AllaRixBI editions the container and folder rights are named with Jet's
        // Str(), which the SQLite host lacks: the report rights are made, then the list load stops.
        [Fact]
        public void OnTheBICoreEditionTheListLoadStopsAtStr()
        {
            Main.gStrAppCore = "BICORE";
            form = new FmMain();

            var e = Assert.Throws<TargetInvocationException>(() => typeof(FmMain).GetMethod("LoadReportList", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(form, null));
            Assert.Contains("no such function: Str", e.InnerException.Message);
            Assert.Equal(3L, Count("select count(*) from acl where function_id = 10107"));
            Assert.Equal(0L, Count("select count(*) from acl where function_id = 10301"));
        }
    }
}
