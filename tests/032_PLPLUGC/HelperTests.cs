using System;
using System.IO;
using System.Threading.Tasks;
using PLLIB;
using PLPLUGC;
using Xunit;

public class HelperTests
{
    [Fact]
    public void LogFileCollectsMessagesInOrder()
    {
        var file = Path.Combine(Path.GetTempPath(), Guid.NewGuid() + ".log");
        File.WriteAllText(file, "old");
        var log = new CLogging();
        log.SetLogFile(file, true);
        log.LogMessage("first;");
        log.LogMessage("second");
        Assert.Equal("first;\r\nsecond\r\n", File.ReadAllText(file));
        File.Delete(file);
    }

    [Fact]
    public void ErrorStackRaisesNewestAndPops()
    {
        int n1 = 5, n2 = 7; string s = "src", d1 = "one", d2 = "two", h = "", c = "";
        Assert.True(modCommonExtensions.PushError(ref n1, ref s, ref d1, ref h, ref c));
        Assert.True(modCommonExtensions.PushError(ref n2, ref s, ref d2, ref h, ref c));
        var ex = Assert.ThrowsAny<Exception>(() => modCommonExtensions.PopError(CError.RaiseActions.eRaiseAndClear));
        Assert.Contains("two", ex.Message);
        ex = Assert.ThrowsAny<Exception>(() => modCommonExtensions.PopError(CError.RaiseActions.eRaiseAndClear));
        Assert.Contains("one", ex.Message);
        int zero = 0;
        Assert.False(modCommonExtensions.PushError(ref zero, ref s, ref d1, ref h, ref c));
    }

    [Fact]
    public void FieldIsFoundInARecordsetByItsName()
    {
        var rs = new ADODB.Recordset();
        rs.Fields.Append("code", ADODB.DataTypeEnum.adVarChar, 10);
        rs.Fields.Append("name", ADODB.DataTypeEnum.adVarChar, 50);
        object fields = rs.Fields;
        Assert.True(modCommonExtensionsII.IsInCollectionII(ref fields, "name"));
        Assert.False(modCommonExtensionsII.IsInCollectionII(ref fields, "colour"));
    }

    [Fact]
    public void CsvListWhoseFirstItemStartsWithAQuotedWordIsSplit()
    {
        // "\"Acme\" Ltd",B as a CSV line: the first item starts with an escaped quote.
        string list = "\"\"\"Acme\"\" Ltd\",B";
        var split = Task.Run(() => (object[])modCommonExtensions.GetArrayListFromCSVString(list));
        Assert.True(split.Wait(TimeSpan.FromSeconds(10)), "the split did not finish");
        Assert.Equal(new object[] { "Acme Ltd", "B" }, split.Result);
    }

    [Theory]
    [InlineData(false)]
    [InlineData(true)]
    public void ComboFieldNeedsMatchingReferenceArrays(bool mismatched)
    {
        string n = "f", a = "Field"; int t = 200, l = 10; var m = enumEditMethod.eEditMethodComboWithRef;
        bool adv = false; object ids = mismatched ? new object[] { 1, 2 } : null, descs = new object[] { "x" }; string ot = "";
        Assert.ThrowsAny<Exception>(() => modIBrowsableExtensions.FieldFactory(ref n, ref a, ref t, ref l, ref m, ref adv, ref ids, ref descs, ref ot));
        ids = new object[] { 1 };
        var f = modIBrowsableExtensions.FieldFactory(ref n, ref a, ref t, ref l, ref m, ref adv, ref ids, ref descs, ref ot);
        Assert.Equal(enumEditMethod.eCombo, f.EditMethod);
    }
}
