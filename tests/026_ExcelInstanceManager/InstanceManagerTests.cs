using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ExcelInstanceManager;
using Xunit;

// Two copies of sleep named like Excel stand for two Excel processes. The user answers Yes to the
// boxes the manager shows: its question before ending one, then the error that no Excel can be
// reached to bring the last one forward (COM is not here).
public class InstanceManagerTests : IDisposable
{
    private readonly string _dir = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))).FullName;
    private readonly List<Process> _excel = new List<Process>();

    public InstanceManagerTests()
    {
        string excel = Path.Combine(_dir, "EXCEL.EXE");
        File.Copy("/bin/sleep", excel);
        for (int i = 0; i < 2; i++) _excel.Add(Process.Start(excel, "120"));
    }

    public void Dispose()
    {
        foreach (var p in _excel.Where(p => !p.HasExited)) p.Kill();
        Directory.Delete(_dir, true);
    }

    [Fact]
    public void TwoAreListedAndEndingOneLeavesOne()
    {
        using (var answerer = new Timer { Interval = 100 })
        using (var form = new fmMain())
        {
            answerer.Tick += (s, e) =>
            {
                foreach (Form open in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                    open.DialogResult = DialogResult.Yes;
            };
            answerer.Start();
            form.Show();
            Assert.Equal("Count: 2", form.lblCount.Text);
            Assert.Equal(2, form.lstProcesses.Items.Count);

            form.btnEndProcess.PerformClick();
            Assert.Equal(1, _excel.Count(p => p.HasExited));
            Assert.Equal("Count: 1", form.lblCount.Text);
        }
    }
}
