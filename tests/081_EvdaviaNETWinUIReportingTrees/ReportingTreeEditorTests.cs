using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Evdavia.NET.ReportTreeInterfaces;
using Evdavia.NET.WinUI.ReportingTrees;
using Xunit;

public class ReportingTreeEditorTests
{
    readonly List<string> dialogs = new List<string>();

    // Shows the editor on a form, as the tree configuration forms do; a message box it opens is noted and closed.
    ucReportingTree Show(Form form, ucReportingTree tree)
    {
        EventHandler close = (s, e) =>
        {
            foreach (var f in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToArray()) { dialogs.Add(f.Text + "|" + f.GetType().GetField("msgbox_text", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(f)); f.Close(); }
        };
        Application.Idle += close;
        form.Controls.Add(tree);
        form.Show();
        Application.DoEvents();
        Application.Idle -= close;
        return tree;
    }

    [Fact]
    public void EditedTreeIsSavedAndReadBackByTheEditor()
    {
        string dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        Directory.CreateDirectory(dir);
        ITreeEntity root = new ReportTreeEntity("1", "Group", "1000 TO 5999");
        ((ReportTreeEntity)root).AddChild(new ReportTreeEntity("2", "Income", "4000 TO 4999"));
        ((ReportTreeEntity)root).AddChild(new ReportTreeEntity("3", "Costs", "5*"));
        using (var form = new Form())
        {
            var editor = Show(form, new ucReportingTree(dir, ref root, true, false));
            editor.dgdEntities.CurrentCell = editor.dgdEntities.Rows[1].Cells["colName"];
            editor.dgdEntities.CurrentCell.Value = "Expenses";
            editor.SaveTree();
        }
        using (var form = new Form())
        {
            var reader = Show(form, new ucReportingTree(dir, "Group.tre"));
            Assert.Equal(new[] { "Income", "Expenses" }, reader.dgdEntities.Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).Select(r => r.Cells["colName"].Value));
            Assert.Equal(new[] { "Income", "Expenses" }, reader.tvReportingTree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
        }
        Assert.Empty(dialogs);
        Directory.Delete(dir, true);
    }
}
