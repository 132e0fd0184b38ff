using Sage.Erp100.Launcher.Bie;
using Xunit;

public class BieSessionTests
{
    public static TheoryData<object, string> TaskData => new TheoryData<object, string>
    {
        { null, "" },
        { new object[] { "Customer", "Invoice" }, "Customer=\nInvoice=" },
        { new object[,] { { "Customer", "01-ABC" }, { "Invoice", 100 } }, "Customer=01-ABC\nInvoice=100" },
        { "plain", "plain" }
    };

    [Theory]
    [MemberData(nameof(TaskData))]
    public void FlattensTaskDataToKeyValueLines(object data, string expected)
    {
        Assert.Equal(expected, BieSession.ObjectToList(data));
    }
}
