namespace Sage.Erp100.Native
{
    /// <summary>
    /// Window messages and SetWindowPos flags.
    /// </summary>
    public static class NativeConstants
    {
        public const uint WM_SYSCOMMAND = 0x0112;
        public const int SC_RESTORE = 0xF120;
        public const uint SWP_NOMOVE = 0x0002;
        public const uint SWP_NOZORDER = 0x0004;
        public const uint SWP_NOACTIVATE = 0x0010;
        public const uint SWP_FRAMECHANGED = 0x0020;
    }
}
