using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Evdavia.NET.ReportTreeInterfaces;
using Evdavia.NET.WinUI.ReportingTrees;
using Xunit;

// The window tests share one display connection: they run one after another.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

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

    // A fresh folder to save in, and the tree the tests edit: Group with Income and Costs.
    static ITreeEntity NewTree(out string dir)
    {
        dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N")) + Path.DirectorySeparatorChar;
        Directory.CreateDirectory(dir);
        ITreeEntity root = new ReportTreeEntity("1", "Group", "1000 TO 5999");
        ((ReportTreeEntity)root).AddChild(new ReportTreeEntity("2", "Income", "4000 TO 4999"));
        ((ReportTreeEntity)root).AddChild(new ReportTreeEntity("3", "Costs", "5*"));
        return root;
    }

    [Fact]
    public void EditedTreeIsSavedAndReadBackByTheEditor()
    {
        ITreeEntity root = NewTree(out string dir);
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

    [Fact]
    public void RowsEditedOneAfterAnotherAreAllKeptByOneSave()
    {
        ITreeEntity root = NewTree(out string dir);
        using (var form = new Form())
        {
            var editor = Show(form, new ucReportingTree(dir, ref root, true, false));
            var grid = editor.dgdEntities;
            foreach (var (row, column, text) in new[] { (2, "colName", "Tax"), (2, "colRule", "6*"), (0, "colName", "Revenue"), (1, "colName", "Expenses") })
            {
                grid.CurrentCell = grid.Rows[row].Cells[column];
                grid.BeginEdit(true);
                grid.EditingControl.Text = text;
            }
            editor.SaveTree();
        }
        using (var form = new Form())
        {
            var reader = Show(form, new ucReportingTree(dir, "Group.tre"));
            Assert.Equal(new[] { "Revenue=4000 TO 4999", "Expenses=5*", "Tax=6*" }, reader.dgdEntities.Rows.Cast<DataGridViewRow>().Where(r => !r.IsNewRow).Select(r => r.Cells["colName"].Value + "=" + r.Cells["colRule"].Value));
        }
        Assert.Empty(dialogs);
        Directory.Delete(dir, true);
    }

    [Fact]
    public void DeletingAUnitKeepsItsChildrenUnderItsParent()
    {
        NewTree(out string dir);
        var income = new ReportTreeEntity("2", "Income", "4*");
        income.AddChild(new ReportTreeEntity("4", "Sales", "41*"));
        ITreeEntity root = new ReportTreeEntity("1", "Group", "1000 TO 5999");
        ((ReportTreeEntity)root).AddChild(income);
        ((ReportTreeEntity)root).AddChild(new ReportTreeEntity("3", "Costs", "5*"));
        using (var form = new Form())
        {
            var editor = Show(form, new ucReportingTree(dir, ref root, true, false));
            var grid = editor.dgdEntities;
            // The grid raises UserDeletingRow before it drops the row, as on the Delete key.
            var row = grid.Rows[0];
            typeof(ucReportingTree).GetMethod("dgdEntities_UserDeletingRow", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(editor, new object[] { grid, new DataGridViewRowCancelEventArgs(row) });
            grid.Rows.Remove(row);
            editor.SaveTree();
        }
        using (var form = new Form())
        {
            var reader = Show(form, new ucReportingTree(dir, "Group.tre"));
            Assert.Equal(new[] { "Costs", "Sales" }, reader.tvReportingTree.Nodes[0].Nodes.Cast<TreeNode>().Select(n => n.Text));
        }
        Assert.Empty(dialogs);
        Directory.Delete(dir, true);
    }
}
