using FENVELIN.Tests;
using System;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using PLPLUGD;
using Xunit;

// The library keeps one message catalogue and one connection, and the pickers are modal: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace PLPLUGD.Tests
{
    public class DialogTests
    {
        readonly Repository repo = Metabase.Repo;

        // Answers the next picker the code opens: checks the named rows and clicks OK.
        static void AnswerPicker(params string[] names)
        {
            EventHandler idle = null;
            idle = (s, e) =>
            {
                var frm = Application.OpenForms.OfType<frmPicker>().FirstOrDefault(f => f.Visible);
                if (frm == null) return;
                Application.Idle -= idle;
                var list = (ListBox)frm.List;
                for (int i = 0; i < list.Items.Count; i++)
                    if (names.Contains(list.GetItemText(list.Items[i])))
                        if (list is CheckedListBox checks) checks.SetItemChecked(i, true); else list.SelectedIndex = i;
                frm.cmdOk.PerformClick();
            };
            Application.Idle += idle;
        }

        [Fact]
        public void PickerReturnsTheIdsOfTheCheckedRows()
        {
            var rows = modCommonExtensionsIII.Arrays1DToIBrowsable(new object[] { new object[] { 1, 2, 3 }, new object[] { "Read", "Write", "Delete" } }, new object[] { "id", "name" });
            bool itemData = true;
            Form parent = null;
            AnswerPicker("Read", "Delete");
            object picked = modPLGUI.UserSelectMultiple(ref rows, ref itemData, modPLGUI.enumSelectMode.eMultiple, "Select Function Type", null, null, ref parent,
                0, "", new object[] { 4000, 1500 }, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", false, false, null, null, false, -1, null);
            Assert.Equal(new[] { 1, 3 }, ((object[])picked).Select(Convert.ToInt32));
        }

        [Fact]
        public void PickerReturnsTheDefaultRowsWhenTheUserLeavesThemChecked()
        {
            var rows = modCommonExtensionsIII.Arrays1DToIBrowsable(new object[] { new object[] { 1, 2, 3 }, new object[] { "Read", "Write", "Delete" } }, new object[] { "id", "name" });
            bool itemData = true;
            Form parent = null;
            AnswerPicker();
            object picked = modPLGUI.UserSelectMultiple(ref rows, ref itemData, modPLGUI.enumSelectMode.eMultiple, "Select Function Type", null, null, ref parent,
                0, "", new object[] { 4000, 1500 }, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", false, false, new object[] { 2 }, null, false, -1, null);
            Assert.Equal(new[] { 2 }, ((object[])picked).Select(Convert.ToInt32));
        }

        [Fact]
        public void DatePickerSelectsTheGivenDayOfJanuary()
        {
            using (var frm = modPLGUI.GetIxsaNixPicker(modPLGUI.enumSelectMode.ePickDate))
            {
                frm.Show();
                frm.DefaultDate(new DateTime(2025, 1, 17));
                Assert.Equal("17-January-2025", frm.calSelect.Tag);
            }
        }

        [Fact]
        public void DatePickerHeadsItsColumnsFromSundayWhereTheWeekStartsOnMonday()
        {
            var saved = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("en-GB");
            try
            {
                using (var frm = modPLGUI.GetIxsaNixPicker(modPLGUI.enumSelectMode.ePickDate))
                {
                    frm.Show();
                    Assert.Equal("SMTWTFS", string.Concat(Enumerable.Range(1, 7).Select(i => frm.lblDayName[(short)i].Text)));
                }
            }
            finally { Thread.CurrentThread.CurrentCulture = saved; }
        }

        [Fact]
        public void SystemVariablePickerReturnsTheChosenVariable()
        {
            string ini = Path.Combine(Path.GetTempPath(), "sysvars-" + Guid.NewGuid().ToString("N") + ".ini");
            File.WriteAllText(ini, "[GlobalSysVars]\nActive=@REGION@,@BRANCH@\n@REGION@=North\n@BRANCH@=12\n");
            try
            {
                AnswerPicker("@BRANCH@");
                Assert.Equal("12", new CSystemVariable { SysVarINIFile = ini }.UserSelect());
            }
            finally { File.Delete(ini); }
        }

        [Fact]
        public void ObjectRightCheckStopsAtTheMetabaseQueryInAccessSql()
        {
            // The securer reads the login's rights with Access SQL (CSTR, &), which the data host refuses.
            var ex = Assert.ThrowsAny<Exception>(() => new PLSecurerFactory().GetSecurer(6, 7));
            Assert.Contains("CSTR", ex.Message);
        }

        static PLLIB.ISecurityAssert Asserter(bool optimistic, params string[] entries)
        {
            var rs = new ADODB.Recordset();
            rs.Fields.Append("aclid", ADODB.DataTypeEnum.adVarChar, 100);
            rs.Open();
            foreach (string entry in entries) { rs.AddNew(); rs.Fields["aclid"].Value = entry; rs.Update(); }
            PLLIB.ISecurityAssert a = new CSecurityAsserter();
            a.ControlObjectTypeID = 3;
            a.ControlObjectType = "Container";
            a.OptimisticObjPermit = optimistic;
            a.OCEMatrix = rs;
            return a;
        }

        [Theory]
        [InlineData(false, 12, true)]   // granted
        [InlineData(false, 13, false)]  // not granted
        [InlineData(true, 12, false)]   // revoked
        [InlineData(true, 13, true)]    // not revoked
        public void AsserterReadsItsListAsGrantsOrAsRevocations(bool optimistic, int objectId, bool permitted)
        {
            int uses = (int)PLLIB.eSecuredActions.eUses;
            Assert.Equal(permitted, Asserter(optimistic, "12." + uses).PermittedOCE(objectId, new object[] { uses }));
        }

        [Fact]
        public void AsserterNamesTheDeniedActionAndObject()
        {
            int uses = (int)PLLIB.eSecuredActions.eUses, select = (int)PLLIB.eSecuredActions.eSelectForReport;
            var ex = Assert.ThrowsAny<Exception>(() => Asserter(false, "12." + uses).AssertPermittedOCE(12, new object[] { select }, "Sales"));
            Assert.Contains("Select For Report", ex.Message);
            Assert.Contains("Sales", ex.Message);
        }

        [Fact]
        public void RequestMonitorRefusesToStartWithoutAComServerLicence()
        {
            var monitor = new PLMonitor { EXEName = "BICore" };
            var ex = Assert.ThrowsAny<Exception>(() => ((PLLIB.ISnapOkToGo)monitor).Check());
            Assert.Contains("not licensed to allow use of the Request Server", ex.Message);
        }
    }
}
