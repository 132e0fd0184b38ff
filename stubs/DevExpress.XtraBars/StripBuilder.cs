// Stand-in for DevExpress.XtraBars (DevExpress WinForms): shows bar item links as Windows Forms
// tool strip items. Each strip item follows its bar item's caption, image and state, and a click
// on it raises the bar item's ItemClick.
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using DevExpress.Utils;
using DevExpress.XtraBars.Ribbon;
using DevExpress.XtraEditors.Repository;

namespace DevExpress.XtraBars
{
    internal static class StripBuilder
    {
        /// <summary>Adds the visible links to a strip's items, a separator before each BeginGroup.</summary>
        internal static void Fill(ToolStripItemCollection target, BarItemLinkCollection links, RibbonControl ribbon, bool inMenu)
        {
            foreach (var link in links)
            {
                if (link.Item == null || !link.Visible || link.Item.Visibility == BarItemVisibility.Never) continue;
                if (link.BeginGroup && target.Count > 0) target.Add(new ToolStripSeparator());
                target.Add(Create(link, ribbon, inMenu));
            }
        }

        internal static ToolStripItem Create(BarItemLink link, RibbonControl ribbon, bool inMenu)
        {
            var item = link.Item;
            ToolStripItem strip;
            switch (item)
            {
                case BarSubItem sub:
                    var drop = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
                    drop.DropDownItems.Add(new ToolStripMenuItem());
                    drop.DropDownOpening += (s, e) =>
                    {
                        sub.RaisePopup();
                        drop.DropDownItems.Clear();
                        Fill(drop.DropDownItems, sub.ItemLinks, ribbon ?? sub.Ribbon, true);
                    };
                    strip = drop;
                    break;
                case RibbonGalleryBarItem gallery:
                    var galleryDrop = inMenu ? (ToolStripDropDownItem)new ToolStripMenuItem() : new ToolStripDropDownButton();
                    galleryDrop.DropDownItems.Add(new ToolStripMenuItem());
                    galleryDrop.DropDownOpening += (s, e) => FillGallery(galleryDrop, gallery);
                    strip = galleryDrop;
                    break;
                case BarStaticItem _:
                    strip = new ToolStripLabel();
                    break;
                case BarEditItem edit:
                    strip = CreateEditor(edit);
                    break;
                default:
                    strip = inMenu ? (ToolStripItem)new ToolStripMenuItem() : new ToolStripButton();
                    break;
            }

            if (!(item is BarSubItem) && !(item is RibbonGalleryBarItem) && !(item is BarStaticItem) && !(item is BarEditItem))
                strip.Click += (s, e) => item.PerformClick(link);
            strip.MouseUp += (s, e) =>
            {
                if (e.Button == MouseButtons.Right && ribbon != null && !inMenu)
                    ribbon.ShowItemCustomizationMenu(link);
            };

            link.StripItem = strip;
            strip.Tag = link;
            void Update(object s, EventArgs e) => Apply(strip, link, ribbon, inMenu);
            item.Changed += Update;
            strip.Disposed += (s, e) => item.Changed -= Update;
            Apply(strip, link, ribbon, inMenu);
            return strip;
        }

        private static void Apply(ToolStripItem strip, BarItemLink link, RibbonControl ribbon, bool inMenu)
        {
            var item = link.Item;
            if (!(strip is ToolStripControlHost)) strip.Text = item is BarEditItem ? item.Caption : item.Caption?.Replace("&&", "&");
            strip.Enabled = item.Enabled;
            strip.Visible = link.Visible && item.Visibility != BarItemVisibility.Never;
            strip.ToolTipText = item.SuperTip?.ToString() ?? item.Hint;
            var large = !inMenu && (item.RibbonStyle & RibbonItemStyles.Large) != 0;
            strip.Image = link.ImageOptions.ImageIndex >= 0 && ribbon?.Images is ImageCollection own && link.ImageIndex < own.Images.Count ? own.Images[link.ImageIndex] : ImageOf(item, ribbon, large);
            if (large) strip.TextImageRelation = TextImageRelation.ImageAboveText;
            var isChecked = item is BarCheckItem check ? check.Checked : item is BarBaseButtonItem button && button.Down;
            if (strip is ToolStripMenuItem menuItem) menuItem.Checked = isChecked;
            if (strip is ToolStripButton stripButton) stripButton.Checked = isChecked;
            if (strip is ToolStripControlHost host && host.Control is NumericUpDown spin && item is BarEditItem edit)
            {
                if (decimal.TryParse(Convert.ToString(edit.EditValue), out var value))
                    spin.Value = Math.Min(Math.Max(value, spin.Minimum), spin.Maximum);
            }
        }

        /// <summary>The item's own image, else its image from the ribbon's image collections.</summary>
        internal static Image ImageOf(BarItem item, RibbonControl ribbon, bool large)
        {
            if (large && item.ImageOptions.LargeImage != null) return item.ImageOptions.LargeImage;
            if (item.ImageOptions.Image != null) return item.ImageOptions.Image;
            var images = large ? ribbon?.LargeImages as ImageCollection : ribbon?.Images as ImageCollection;
            var index = large ? item.LargeImageIndex : item.ImageIndex;
            if (images != null && index >= 0 && index < images.Images.Count) return images.Images[index];
            if (large) return ImageOf(item, ribbon, false);
            return null;
        }

        private static ToolStripItem CreateEditor(BarEditItem edit)
        {
            if (edit.Edit is RepositoryItemSpinEdit settings)
            {
                var spin = new NumericUpDown
                {
                    Minimum = settings.MinValue,
                    Maximum = settings.MaxValue > settings.MinValue ? settings.MaxValue : decimal.MaxValue,
                    Increment = settings.Increment,
                    Width = edit.EditWidth,
                };
                spin.ValueChanged += (s, e) => edit.EditValue = settings.IsFloatValue ? (object)spin.Value : (int)spin.Value;
                return new ToolStripControlHost(spin);
            }
            var box = new ToolStripTextBox { Width = edit.EditWidth, Text = Convert.ToString(edit.EditValue) };
            box.TextChanged += (s, e) => edit.EditValue = box.Text;
            return box;
        }

        private static void FillGallery(ToolStripDropDownItem drop, RibbonGalleryBarItem gallery)
        {
            drop.DropDownItems.Clear();
            foreach (var group in gallery.Gallery.Groups)
            {
                if (drop.DropDownItems.Count > 0) drop.DropDownItems.Add(new ToolStripSeparator());
                drop.DropDownItems.Add(new ToolStripLabel(group.Caption) { Font = new Font(drop.Font, FontStyle.Bold) });
                foreach (var galleryItem in group.Items.ToList())
                {
                    var menuItem = new ToolStripMenuItem(galleryItem.Caption, galleryItem.Image)
                    {
                        Checked = galleryItem.Checked,
                        ToolTipText = galleryItem.Description,
                    };
                    menuItem.Click += (s, e) => gallery.Gallery.OnItemClick(galleryItem);
                    drop.DropDownItems.Add(menuItem);
                }
            }
        }
    }
}
