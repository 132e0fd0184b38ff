using System;
using System.Runtime.InteropServices;

/// <summary>The native window handle type as the host declares it.</summary>
public struct HWND__
{
    public int unused;
}

/// <summary>Helpers the host side of the bridge provides: window calls, error hand-off and enum parsing.</summary>
internal static unsafe class HostBridge
{
    [DllImport("user32.dll")]
    public static extern int IsWindow(HWND__* hWnd);

    [DllImport("user32.dll")]
    public static extern int PostMessageW(HWND__* hWnd, uint msg, uint wParam, int lParam);

    /// <summary>The message of the last exception, kept for the host to read.</summary>
    public static string LastExceptionMessage;

    /// <summary>Keeps the exception's message for the host and returns its HRESULT.</summary>
    public static int ClrSetExceptionMessage(Exception e)
    {
        LastExceptionMessage = e.Message;
        return e.HResult;
    }

    /// <summary>Parses an enum name or number, ignoring case.</summary>
    public static object EnumParse(Type enumType, string value)
    {
        return Enum.Parse(enumType, value, true);
    }
}
