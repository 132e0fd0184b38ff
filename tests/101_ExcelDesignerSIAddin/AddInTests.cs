using System;
using System.Collections.Generic;
using Microsoft.VisualBasic.CompilerServices;
using Xunit;

public class AddInTests
{
    [Fact]
    public void HostListsTheProceduresAfterTheKeyHandshake()
    {
        dynamic addIn = Activator.CreateInstance(typeof(ExcelDesignerSIAddin.Custom).Assembly.GetType("ExcelDesignerSIAddin.Custom"));
        Assert.Equal("", (string)addIn.AuthoriseCall("wrong key"));
        var names = new List<string>();
        for (int i = 1; i <= (int)addIn.UserProcCount; i++) names.Add((string)ProcName(addIn, i));
        Assert.Contains("FinaliseRETINC", names);
        Assert.Contains("MapAccountCategories", names);
    }

    // the host reads UserProc(i).Name late-bound, as Visual Basic does
    static object ProcName(object addIn, int i) =>
        NewLateBinding.LateGet(NewLateBinding.LateGet(addIn, null, "UserProc", new object[] { i }, null, null, null), null, "Name", new object[0], null, null, null);
}
