using System;
using Microsoft.VisualBasic.CompilerServices;
using Xunit;

public class AddInTests
{
    [Fact]
    public void HostListsTheProceduresAfterTheKeyHandshake()
    {
        // the host creates the add-in by its class name, as CreateObject does
        dynamic addIn = Activator.CreateInstance(typeof(LANVEZA.Custom).Assembly.GetType("LANVEZA.Custom"));
        Assert.Equal("", (string)addIn.AuthoriseCall("wrong key"));
        Assert.True((int)addIn.UserProcCount >= 1);
        Assert.Equal("FinaliseRETINC", (string)ProcName(addIn, 1));
    }

    // the host reads UserProc(i).Name late-bound, as Visual Basic does
    static object ProcName(object addIn, int i) =>
        NewLateBinding.LateGet(NewLateBinding.LateGet(addIn, null, "UserProc", new object[] { i }, null, null, null), null, "Name", new object[0], null, null, null);
}
