using System.Linq;
using System.Windows.Forms;
using Evdavia.NET.Tests;
using Xunit;

namespace Evdavia.NET.WinUI.Tests
{
    [Collection("repository")]
    public class ReportViewerTests
    {
        [Theory]
        [InlineData("HQ", "Finance: Balance Sheet, Income Statement; Sales: Sales by Region")]
        [InlineData("BR1", "Finance: Balance Sheet, Income Statement")]
        public void ListsThePublishedReportsByFolder(string tenant, string listed)
        {
            using (new SampleRepository())
            using (var form = new frmReportViewer { Parent = new ReportViewer { TenantCode = tenant } })
            {
                form.Show();
                var tree = (TreeView)form.Controls.Find("tvReports", true).Single();
                Assert.Equal(listed, string.Join("; ", tree.Nodes.Cast<TreeNode>().Select(f => f.Text.Trim() + ": " + string.Join(", ", f.Nodes.Cast<TreeNode>().Select(r => r.Text)))));
                Assert.Equal("Assets", form.txtDescription.Text);
            }
        }

        [Fact]
        public void RunRunsTheReportWhoseDescriptionIsShown()
        {
            using (new SampleRepository())
            using (var form = new frmReportViewer { Parent = new ReportViewer { TenantCode = "HQ" } })
            {
                long run = -1;
                form.Parent.ReportSelected += id => run = id;
                form.Show();
                ((Button)form.Controls.Find("btnRun", true).Single()).PerformClick();
                Assert.Equal(10, run);
            }
        }
    }
}
