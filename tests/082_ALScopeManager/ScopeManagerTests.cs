using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ALScopeManager;
using FENVELIN.Tests;
using Xunit;

namespace ALScopeManager.Tests
{
    public class ScopeManagerTests
    {
        static Repository NewRepository()
        {
            var repo = new Repository();
            repo.Scalar("INSERT INTO tenant (id, code, name) VALUES (1, 'ACME', 'Acme Ltd'), (2, 'BETA', 'Beta Corp')");
            repo.Scalar("INSERT INTO groups (id, name, type) VALUES (10, 'Finance', 'GROUP'), (11, 'Sales', 'GROUP')");
            repo.Scalar("INSERT INTO report (id, name, consolidator, published) VALUES (100, 'Profit and Loss', 0, 0), (101, 'Balance Sheet', 0, 0), (102, 'Sales by Region', 0, 0)");
            repo.Scalar("INSERT INTO group_detail (group_id, member_id, member_type) VALUES (10, 100, 1), (10, 101, 1), (11, 102, 1)");
            modScopeManager.gstrConn = repo.ConnectionString;
            modScopeManager.gblnLoaded = true;
            return repo;
        }

        static ucALScopeManager Manager(frmScopeManager form) => (ucALScopeManager)form.panelMain.Controls[0];

        static void Check(ucALScopeManager manager, string node, string tenant, bool check = true)
        {
            // As a click on the node does: select it and load its tenants' check marks.
            var treeNode = manager.tvwObjects.Nodes.Find(node, true).Single();
            manager.tvwObjects.SelectedNode = treeNode;
            typeof(ucALScopeManager).GetMethod("HandleNodeClick", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(manager, new object[] { treeNode });
            manager.lstObjectScope.Items[tenant].Checked = check;
        }

        static long[] TenantsOf(Repository repo, long id, ALTenanAssignment.eMetaDataObjectType type) =>
            new ALTenanAssignment(repo.ConnectionString).GetTenantsForObject(id, type).Cast<object>()
                .Select(r => Convert.ToInt64(((object[])r)[0])).OrderBy(t => t).ToArray();

        [Fact]
        public void AssignTwoReportsAndAFolderToATenant_AndReadThemBack()
        {
            using (var repo = NewRepository())
            {
                using (var form = new frmScopeManager())
                {
                    var manager = Manager(form);
                    Assert.Equal(new[] { "Finance", "Sales" }, manager.tvwObjects.Nodes.Cast<TreeNode>().Select(n => n.Text));
                    Assert.Equal(new[] { "ALL", "T1", "T2" }, manager.lstObjectScope.Items.Cast<ListViewItem>().Select(i => i.Name));
                    Assert.True(manager.lstObjectScope.Items["ALL"].Checked);

                    Check(manager, "R100", "T1");
                    Check(manager, "R101", "T1");
                    Check(manager, "F10", "T1");
                    Assert.False(manager.lstObjectScope.Items["ALL"].Checked);
                }
                Assert.Equal(new[] { 1L }, TenantsOf(repo, 100, ALTenanAssignment.eMetaDataObjectType.Report));
                Assert.Equal(new[] { 1L }, TenantsOf(repo, 101, ALTenanAssignment.eMetaDataObjectType.Report));
                Assert.Equal(new[] { 1L }, TenantsOf(repo, 10, ALTenanAssignment.eMetaDataObjectType.Folder));
                Assert.Empty(TenantsOf(repo, 102, ALTenanAssignment.eMetaDataObjectType.Report));

                // A new window shows the first folder's tenants as stored.
                using (var form = new frmScopeManager())
                {
                    var items = Manager(form).lstObjectScope.Items;
                    Assert.Equal(new[] { false, true, false }, new[] { items["ALL"].Checked, items["T1"].Checked, items["T2"].Checked });
                }
            }
        }

        [Fact]
        public void CheckingAllTenants_MakesTheObjectGlobalAgain()
        {
            using (var repo = NewRepository())
            using (var form = new frmScopeManager())
            {
                var manager = Manager(form);
                Check(manager, "R102", "T1");
                Check(manager, "R102", "T2");
                Assert.Equal(new[] { 1L, 2L }, TenantsOf(repo, 102, ALTenanAssignment.eMetaDataObjectType.Report));

                Check(manager, "R102", "T2", false);
                Assert.Equal(new[] { 1L }, TenantsOf(repo, 102, ALTenanAssignment.eMetaDataObjectType.Report));

                Check(manager, "R102", "ALL");
                Assert.Empty(TenantsOf(repo, 102, ALTenanAssignment.eMetaDataObjectType.Report));
                Assert.False(manager.lstObjectScope.Items["T1"].Checked);
            }
        }

        [Fact]
        public void ASecondTenantIsAssignedAndARepeatAddsNoRow()
        {
            using (var repo = NewRepository())
            {
                var report = ALTenanAssignment.eMetaDataObjectType.Report;
                var assignment = new ALTenanAssignment(repo.ConnectionString) { ObjectId = 102, ObjectTypeId = (long)report };
                foreach (var tenant in new long[] { 1, 2, 1 }) assignment.AssignObjectToTenant(tenant, 102, report);
                Assert.Equal(new[] { 1L, 2L }, TenantsOf(repo, 102, report));
            }
        }

        [Fact]
        public void ARightClickedNodeGetsTheTenantItShows()
        {
            using (var repo = NewRepository())
            using (var form = new frmScopeManager())
            {
                var manager = Manager(form);
                var node = manager.tvwObjects.Nodes.Find("R102", true).Single();
                typeof(ucALScopeManager).GetMethod("tvwObjects_NodeMouseClick", BindingFlags.NonPublic | BindingFlags.Instance)
                    .Invoke(manager, new object[] { manager.tvwObjects, new TreeNodeMouseClickEventArgs(node, MouseButtons.Right, 1, 0, 0) });
                manager.lstObjectScope.Items["T2"].Checked = true;
                Assert.Equal(new[] { 2L }, TenantsOf(repo, 102, ALTenanAssignment.eMetaDataObjectType.Report));
                Assert.Empty(TenantsOf(repo, 10, ALTenanAssignment.eMetaDataObjectType.Folder));
            }
        }
    }
}
