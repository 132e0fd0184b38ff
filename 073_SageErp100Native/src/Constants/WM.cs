namespace Sage.Erp100.Native.Constants
{
    /// <summary>
    /// Window message numbers.
    /// </summary>
    public static class WM
    {
        public const uint WM_USER = 0x0400;
    }
}
