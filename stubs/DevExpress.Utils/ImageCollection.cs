// Stand-in for DevExpress.Utils (DevExpress WinForms): ImageCollection, a keyed list of images
// that controls draw their item images from.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;

namespace DevExpress.Utils
{
    /// <summary>Images with an optional key each, indexed like an ImageList.</summary>
    public class Images
    {
        private readonly List<Image> _images = new List<Image>();
        private readonly List<string> _keys = new List<string>();

        public int Count => _images.Count;

        public IList<string> Keys => _keys.AsReadOnly();

        public Image this[int index]
        {
            get => _images[index];
            set => _images[index] = value;
        }

        public Image this[string key] => _keys.IndexOf(key) is var i && i >= 0 ? _images[i] : null;

        public int Add(Image image, string key)
        {
            _images.Add(image);
            _keys.Add(key ?? string.Empty);
            return _images.Count - 1;
        }

        public int Add(Image image) => Add(image, null);

        public void Clear()
        {
            _images.Clear();
            _keys.Clear();
        }
    }

    /// <summary>The serialized form of an ImageCollection's images, as a form's resources keep it.</summary>
    [Serializable]
    public class ImageCollectionStreamer
    {
        private readonly List<Image> _images = new List<Image>();
        private readonly List<string> _keys = new List<string>();

        public ImageCollectionStreamer() { }

        public ImageCollectionStreamer(ImageCollection collection)
        {
            for (var i = 0; i < collection.Images.Count; i++)
            {
                _images.Add(collection.Images[i]);
                _keys.Add(collection.Images.Keys[i]);
            }
        }

        internal void LoadInto(ImageCollection collection)
        {
            for (var i = 0; i < _images.Count; i++)
                collection.Images.Add(_images[i], _keys[i]);
        }
    }

    public class ImageCollection : Component, ISupportInitialize
    {
        public ImageCollection() { }

        public ImageCollection(IContainer container) { container?.Add(this); }

        public Images Images { get; } = new Images();

        public Size ImageSize { get; set; } = new Size(16, 16);

        public Color TransparentColor { get; set; }

        public ImageCollectionStreamer ImageStream
        {
            get => new ImageCollectionStreamer(this);
            set
            {
                Images.Clear();
                value?.LoadInto(this);
            }
        }

        public void BeginInit() { }

        public void EndInit() { }
    }
}
