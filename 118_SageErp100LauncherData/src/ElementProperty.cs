/*
 * String constants naming element properties, such as caption, enabled state, visibility, image
 * indexes, drag permission and tag, so that callers share one spelling.
 */
namespace Sage.Erp100.Launcher.Data
{
    public static class ElementProperty
    {
        public const string Caption = "Caption";
        public const string Enabled = "Enabled";
        public const string Visible = "Visible";
        public const string ImageIndex = "ImageIndex";
        public const string SmallImageIndex = "SmallImageIndex";
        public const string LargeImageIndex = "LargeImageIndex";
        public const string CanDrag = "CanDrag";
        public const string Tag = "Tag";
    }
}
