// Stands in for Codejock's ImageManager ActiveX control (XtremeCommandBars.dll): it keeps the icons the
// command bars show, each under the ids it was added for.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;

namespace XtremeCommandBars
{
    public class ImageManagerIcons
    {
        private readonly Dictionary<int, Image> images = new Dictionary<int, Image>();

        /// <summary>
        /// Adds the bitmap of the handle under the ids (one id, or an array of them): with several ids the
        /// bitmap is a strip of equal images, one for each id from the left.
        /// </summary>
        public void AddBitmap(int hbitmap, object ids, XTPImageState state, bool alphaBitmap)
        {
            object[] idList = ids as object[] ?? new[] { ids };
            // A 32-bit number carries a whole bitmap handle only on Windows or in a 32-bit process; elsewhere
            // the handle is a pointer that the number cuts short, so the ids stay without an image.
            if (Environment.OSVersion.Platform != PlatformID.Win32NT && IntPtr.Size != 4) return;
            using (Image strip = Image.FromHbitmap(new IntPtr(hbitmap)))
            {
                int width = strip.Width / idList.Length;
                for (int i = 0; i < idList.Length; i++)
                {
                    var image = new Bitmap(width, strip.Height);
                    using (Graphics g = Graphics.FromImage(image))
                        g.DrawImage(strip, new Rectangle(0, 0, width, strip.Height), new Rectangle(i * width, 0, width, strip.Height), GraphicsUnit.Pixel);
                    images[Convert.ToInt32(idList[i])] = image;
                }
            }
        }

        public int Count => images.Count;

        /// <summary>The icon of the id, or Nothing.</summary>
        internal Image GetImage(int id) => images.TryGetValue(id, out Image image) ? image : null;
    }

    /// <summary>Holds icons for other controls; it shows nothing itself.</summary>
    [Guid("ce5bff46-02f0-4469-be64-effca647146c")]
    public class ImageManager : Control
    {
        public ImageManagerIcons Icons { get; } = new ImageManagerIcons();
    }
}
