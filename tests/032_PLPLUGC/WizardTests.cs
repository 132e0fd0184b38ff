using System;
using System.Linq;
using System.Windows.Forms;
using PLPLUGC;
using Xunit;

// The function wizard, with 101's add-in beside the library as in the program's folder, added by
// its upper-cased DLL name as the core adds a third-party add-in.
public class WizardTests
{
    [Fact]
    public void WizardListsTheAddInsProceduresAndGivesTheCallPicked()
    {
        var macro = new CDescribedMacro();
        macro.AddPlugInModule("EXCELDESIGNERSIADDIN", "Excel Designer");
        string[] listed = null;
        EventHandler pick = (s, e) =>
        {
            foreach (frmWizard w in Application.OpenForms.OfType<frmWizard>().Where(f => f.Visible).ToList())
            {
                w.cboDLL.SelectedIndex = 1;
                w.cboModule.SelectedIndex = 0;
                listed = w.lvwFunc.Items.Cast<ListViewItem>().Select(i => i.Text).ToArray();
                w.lvwFunc.Items[2].Focused = true;
                w.lvwFunc.Items[2].Selected = true;
                w.cmdOk.PerformClick();
            }
        };
        Application.Idle += pick;
        object parent = null;
        try { Assert.Equal("EXCELDESIGNERSIADDIN.Custom.FinaliseRETINC()", macro.UserSelectPlugInModule(ref parent)); }
        finally { Application.Idle -= pick; }
        Assert.Equal(new[] { "Sample1", "Sample2", "FinaliseRETINC", "MapAccountCategories", "AddNewAccounts" }, listed);
    }

    [Fact]
    public void CallWithoutArgumentsGivesItsParametersNoValues()
    {
        var macro = new CDescribedMacro { PersistString = "EXCELDESIGNERSIADDIN.Custom.MapAccountCategories" };
        var browse = (PLLIB.IBrowsable)macro;
        browse.Refresh();
        Assert.Equal("MapAccountCategories - (MODULE: EXCELDESIGNERSIADDIN.Custom)", browse.Name);
        Assert.Equal("", browse.RawData.Fields[2].Value as string ?? "");
    }
}
