using System.Drawing;

namespace Evdavia.NET.WinUI.My
{
    /// <summary>
    /// The viewer's resources: the caption of its error messages and its window icon (a blank
    /// placeholder).
    /// </summary>
    internal static class Resources
    {
        internal static string ERROR_MESSAGE_HEADER => "Error";

        internal static Icon Viewer => Icon.FromHandle(new Bitmap(16, 16).GetHicon());
    }
}
