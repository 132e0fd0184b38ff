using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using Xunit;

public class Calc
{
    public string Add(int a, int b) { return "int " + (a + b); }
    public string Add(string a, string b) { return "string " + a + b; }
    public string Add(double a, params int[] rest) { return "params " + (a + rest.Sum()); }
    public string Paint(ConsoleColor color, int times = 2) { return color + "x" + times; }
    public string Scale(int a, int[] factors = null) { return a + (factors == null ? " unscaled" : " scaled"); }
    public event EventHandler Changed;
    public void Change() { Changed?.Invoke(this, EventArgs.Empty); }
}

public static class CalcExtensions
{
    public static IEnumerable<T> Twice<T>(this IEnumerable<T> items) { return items.Concat(items); }
    public static string Labelled<T>(this T item) { return "[" + item + "]"; }
    public static int Total(this IEnumerable<int> items) { return items.Sum(); }
}

public class BridgeTests
{
    // What the native host does: a late-bound call by name through the custom binder.
    static object Call(object target, string name, params object[] args)
    {
        return target.GetType().InvokeMember(name, BindingFlags.InvokeMethod | BindingFlags.Public | BindingFlags.OptionalParamBinding |
            BindingFlags.Instance, ClrBinder.Instance, target, args);
    }

    [Theory]
    [InlineData(new object[] { 1, 2 }, "int 3")]
    [InlineData(new object[] { "a", "b" }, "string ab")]
    [InlineData(new object[] { 1.5, 2, 3 }, "params 6.5")]
    public void OverloadIsChosen(object[] args, string expected)
    {
        Assert.Equal(expected, Call(new Calc(), "Add", args));
    }

    [Fact]
    public void EnumNameAndOptionalArgumentAreMapped()
    {
        Assert.Equal("Redx2", Call(new Calc(), "Paint", "red"));
        Assert.ThrowsAny<ArgumentException>(() => Call(new Calc(), "Paint", "Purple"));
    }

    [Fact]
    public void MissingArrayArgumentTakesTheDefault()
    {
        Assert.Equal("3 unscaled", Call(new Calc(), "Scale", 3, Missing.Value));
    }

    [Fact]
    public void GenericExtensionMethodIsFound()
    {
        var list = new List<int> { 1, 2 };
        MethodInfo method = ClrExtensions.GetExtensionMethod("twice", new object[] { list });
        Assert.Equal(new[] { 1, 2, 1, 2 }, (IEnumerable<int>)method.Invoke(null, new object[] { list }));
        Assert.Null(ClrExtensions.GetExtensionMethod("Twice", new object[] { 5 }));
    }

    [Fact]
    public void ExtensionMethodFitsTheArgumentTypes()
    {
        MethodInfo labelled = ClrExtensions.GetExtensionMethod("Labelled", new object[] { 5 });
        Assert.Equal("[5]", labelled.Invoke(null, new object[] { 5 }));
        Assert.Null(ClrExtensions.GetExtensionMethod("Total", new object[] { new List<string> { "a" } }));
        Assert.Equal(3, ClrExtensions.GetExtensionMethod("Total", new object[] { new List<int> { 1, 2 } }).Invoke(null, new object[] { new List<int> { 1, 2 } }));
    }

    [Fact]
    public void AssemblyIsResolvedAndCached()
    {
        string file = typeof(Assert).Assembly.Location;
        Assembly first = ClrResolver.LoadAssembly(file);
        Assert.Equal("xunit.assert", first.GetName().Name);
        Assert.Same(first, ClrResolver.LoadAssembly(file.Substring(0, file.Length - 4)));
        Assert.Throws<FileNotFoundException>(() => ClrResolver.LoadAssembly(""));
        Assert.ThrowsAny<IOException>(() => ClrResolver.LoadAssembly("NoSuchAssembly"));
    }

    [UnmanagedFunctionPointer(CallingConvention.StdCall)]
    delegate void EventCallback(int obj, IntPtr name, int wParam, int lParam);

    [Fact]
    public unsafe void EventReachesTheCallback()
    {
        var seen = new List<string>();
        EventCallback callback = (obj, name, w, l) => seen.Add(obj + " " + Marshal.PtrToStringUni(name));
        var calc = new Calc();
        using (var events = new ClrEvents(7, (void*)Marshal.GetFunctionPointerForDelegate(callback), calc, typeof(Calc)))
        {
            fixed (byte* name = System.Text.Encoding.ASCII.GetBytes("changed\0"))
            {
                Assert.Equal(0, events.EnableEvent((sbyte*)name));
                calc.Change();
                Assert.Equal(0, events.DisableEvent((sbyte*)name));
            }
            calc.Change();
            fixed (byte* name = System.Text.Encoding.ASCII.GetBytes("Missing\0"))
                Assert.Equal(unchecked((int)0x80020004), events.EnableEvent((sbyte*)name));
        }
        Assert.Equal(new[] { "7 Changed" }, seen);
        GC.KeepAlive(callback);
    }
}
