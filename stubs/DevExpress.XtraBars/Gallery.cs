// Stand-in for DevExpress.XtraBars' ribbon gallery and skin gallery helper (DevExpress WinForms):
// a gallery is groups of captioned items shown as a drop-down menu; the skin gallery lists the
// registered skin names by group, and picking one makes it the active skin.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using DevExpress.LookAndFeel;
using DevExpress.Skins;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;

namespace DevExpress.XtraBars.Ribbon
{
    public class GalleryItem
    {
        public GalleryItem() { }

        public GalleryItem(Image image, string caption, string description)
        {
            Image = image;
            Caption = caption;
            Description = description;
        }

        public string Caption { get; set; }
        public string Description { get; set; }
        public Image Image { get; set; }
        public Image HoverImage { get; set; }
        public object Tag { get; set; }
        public object Value { get; set; }
        public bool Checked { get; set; }
        public GalleryItemGroup GalleryGroup { get; internal set; }
    }

    public class GalleryItemCollection : List<GalleryItem>
    {
        private readonly GalleryItemGroup _group;

        internal GalleryItemCollection(GalleryItemGroup group) { _group = group; }

        public new void Add(GalleryItem item)
        {
            item.GalleryGroup = _group;
            base.Add(item);
        }

        public new void Insert(int index, GalleryItem item)
        {
            item.GalleryGroup = _group;
            base.Insert(Math.Min(Math.Max(index, 0), Count), item);
        }
    }

    public class GalleryItemGroup
    {
        public GalleryItemGroup()
        {
            Items = new GalleryItemCollection(this);
        }

        public string Caption { get; set; }
        public GalleryItemCollection Items { get; }
    }

    public class GalleryItemClickEventArgs : EventArgs
    {
        public GalleryItemClickEventArgs(GalleryItem item) { Item = item; }
        public GalleryItem Item { get; }
    }

    public delegate void GalleryItemClickEventHandler(object sender, GalleryItemClickEventArgs e);

    public class GalleryAppearances
    {
        public StateAppearances ItemCaptionAppearance { get; } = new StateAppearances();
    }

    public class StateAppearances
    {
        public AppearanceObject Normal { get; } = new AppearanceObject();
        public AppearanceObject Hovered { get; } = new AppearanceObject();
        public AppearanceObject Pressed { get; } = new AppearanceObject();
    }

    public class RibbonGallery
    {
        public List<GalleryItemGroup> Groups { get; } = new List<GalleryItemGroup>();
        public GalleryAppearances Appearance { get; } = new GalleryAppearances();
        public bool AllowHoverImages { get; set; }
        public bool FixedHoverImageSize { get; set; }
        public Size ImageSize { get; set; }
        public Locations ItemImageLocation { get; set; }
        public int ColumnCount { get; set; }
        public int RowCount { get; set; }

        public event GalleryItemClickEventHandler ItemClick;

        /// <summary>Checks the clicked item alone and raises ItemClick.</summary>
        internal void OnItemClick(GalleryItem item)
        {
            foreach (var other in Groups.SelectMany(g => g.Items)) other.Checked = other == item;
            ItemClick?.Invoke(this, new GalleryItemClickEventArgs(item));
        }
    }
}

namespace DevExpress.XtraBars
{
    public class RibbonGalleryBarItem : BarItem
    {
        public RibbonGallery Gallery { get; } = new RibbonGallery();
    }
}

namespace DevExpress.XtraBars.Helpers
{
    public class SkinGalleryCreateItemEventArgs : EventArgs
    {
        internal SkinGalleryCreateItemEventArgs(GalleryItem item, string skinName, bool useLargeIcons)
        {
            GalleryItem = item;
            SkinName = skinName;
            UseLargeIcons = useLargeIcons;
        }

        public GalleryItem GalleryItem { get; }
        public string SkinName { get; }
        public bool UseLargeIcons { get; }
    }

    public delegate void SkinGalleryCreateItemEventHandler(object sender, SkinGalleryCreateItemEventArgs e);

    public static class SkinHelper
    {
        public static event SkinGalleryCreateItemEventHandler CreateGalleryItem;

        /// <summary>
        /// Fills a gallery with one group per skin group and one item per registered skin, lets
        /// CreateGalleryItem adjust each item, and makes a picked item the active skin.
        /// </summary>
        public static void InitSkinGallery(RibbonGalleryBarItem galleryItem, bool useLargeIcons)
        {
            var gallery = galleryItem.Gallery;
            gallery.Groups.Clear();
            foreach (var skins in SkinManager.Default.Skins.GroupBy(s => s.Group))
            {
                var group = new GalleryItemGroup { Caption = skins.Key };
                gallery.Groups.Add(group);
                foreach (var skin in skins)
                {
                    var item = new GalleryItem { Caption = skin.SkinName, Value = skin.SkinName, Tag = skin.SkinName, Checked = skin.SkinName == UserLookAndFeel.Default.SkinName };
                    group.Items.Add(item);
                    CreateGalleryItem?.Invoke(null, new SkinGalleryCreateItemEventArgs(item, skin.SkinName, useLargeIcons));
                }
            }
            gallery.ItemClick += (s, e) =>
            {
                if (e.Item.Tag is string name) UserLookAndFeel.Default.SkinName = name;
            };
        }
    }
}
