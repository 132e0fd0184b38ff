using System;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Text;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// An abstraction for a pidl that provides most common uses.
    /// </summary>
    public class PidlObject : IDisposable
    {
        //
        // Private data.
        //

        private IntPtr _pidl;
        private string _description;
        private string _location;
        private Image _smallImage;
        private Image _largeImage;
        private bool _disposed;

        //
        // Private constants.
        //

        private const SHGFI SmallFlags = SHGFI.DisplayName | SHGFI.Icon | SHGFI.PIDL | SHGFI.SmallIcon | SHGFI.TypeName;
        /// <summary>
        /// The item is identified by its pidl, so the shell answers from the item itself.
        /// </summary>
        private const SHGFI LargeFlags = SHGFI.DisplayName | SHGFI.Icon | SHGFI.PIDL | SHGFI.TypeName;
        private const int FileAttributeNormal = 128;

        /// <summary>
        /// Get the resource description for this file object.
        /// </summary>
        private string GetDescription()
        {
            if (!string.IsNullOrEmpty(_description)) return _description;
            // The description is filled in as a side effect of loading the small icon.
            if (_smallImage == null) _smallImage = GetImage(SmallFlags);
            return _description;
        }

        /// <summary>
        /// Load the image (small or large) and initialize the description.
        /// </summary>
        /// <param name="flags">
        /// The SHGetFileInfo options flags.
        /// </param>
        private Image GetImage(SHGFI flags)
        {
            if (_pidl == IntPtr.Zero) return null;

            var structure = new SHFILEINFO();
            var size = (uint)Marshal.SizeOf(structure);

            // A zero return means no icon handle was given, so there is nothing to destroy.
            if (NativeMethods.SHGetFileInfo(_pidl, FileAttributeNormal, out structure, size, flags) == IntPtr.Zero) return null;

            if (string.IsNullOrEmpty(_description)) _description = structure.szDisplayName;

            try
            {
                // The PNG round trip leaves an Image that does not depend on the icon handle,
                // which is destroyed in the finally block.
                using (var icon = Icon.FromHandle(structure.hIcon))
                {
                    using (var bitmap = icon.ToBitmap())
                    {
                        using (var stream = new MemoryStream())
                        {
                            bitmap.Save(stream, System.Drawing.Imaging.ImageFormat.Png);
                            using (var image = Image.FromStream(stream))
                            {
                                return new Bitmap(image);
                            }
                        }
                    }
                }
            }
            finally
            {
                // The returned icon belongs to the caller and must always be destroyed, even if
                // conversion throws.
                NativeMethods.DestroyIcon(structure.hIcon);
            }
        }

        /// <summary>
        /// Load the location of the resource.
        /// </summary>
        private string GetLocation()
        {
            if (!string.IsNullOrEmpty(_location)) return _location;
            if (_pidl == IntPtr.Zero) return null;

            var builder = new StringBuilder(4096);
            // A failed lookup is stored as empty, and empty is not cached, so the next access
            // calls the shell again.
            _location = NativeMethods.SHGetPathFromIDList(_pidl, builder) ? builder.ToString() : string.Empty;
            return _location;
        }

        /// <summary>
        /// Called when the object is being disposed.
        /// </summary>
        /// <param name="disposing">
        /// True if the object is being disposed, otherwise false and not processed.
        /// </param>
        protected virtual void Dispose(bool disposing)
        {
            if (_disposed) return;
            // There is no finalizer, so the pidl is freed only through an explicit Dispose.
            if (!disposing) return;

            try
            {
                if (_pidl != IntPtr.Zero)
                {
                    Marshal.FreeCoTaskMem(_pidl);
                }

                if (_smallImage != null)
                {
                    try { _smallImage.Dispose(); }
                    catch { _smallImage = null; }
                }

                if (_largeImage != null)
                {
                    try { _largeImage.Dispose(); }
                    catch { _largeImage = null; }
                }
            }
            finally
            {
                _pidl = IntPtr.Zero;
                _smallImage = null;
                _largeImage = null;
                _disposed = true;
            }
        }

        /// <summary>
        /// Create a pidl from a given base64-encoded string (and that string can be quite large).  A 
        /// standard base64-encoded pidl is a series of digits and slashes.
        /// </summary>
        /// <param name="base64Pidl">
        /// The round-trip-ready base64-encoded pidl string.
        /// </param>
        public PidlObject(string base64Pidl)
        {
            if (string.IsNullOrEmpty(base64Pidl)) throw new ArgumentNullException("base64Pidl");

            // The buffer comes from AllocCoTaskMem, which matches the FreeCoTaskMem in Dispose.
            // Invalid base64 throws FormatException.
            _pidl = ShellUtils.IdListFromString(base64Pidl);
        }

        /// <summary>
        /// Create a pidl from a given IDList (or pidl).  This constructor takes
        /// ownership of the pidl and will remove it in either the call to Dispose or
        /// on destruction.
        /// </summary>
        /// <param name="pidl">
        /// The id list given.  This class takes ownership of the pidl
        /// and will free it on either a call to Dispose or the object goes out
        /// of scope.
        /// </param>
        public PidlObject(IntPtr pidl)
        {
            if (pidl == IntPtr.Zero) throw new ArgumentNullException("pidl");

            _pidl = pidl;
        }

        /// <summary>
        /// Called when the class is being disposed.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// Get the round-trip ready base64-encoded pidl string from a given file.
        /// </summary>
        /// <param name="fileName">
        /// Any valid file name.
        /// </param>
        /// <returns>
        /// The base64 encoded pidl for the given file name.
        /// </returns>
        public static string GetPidl(string fileName)
        {
            if (string.IsNullOrWhiteSpace(fileName)) return null;

            var pidl = ShellUtils.IdListFromFileName(fileName);

            try
            {
                return pidl != IntPtr.Zero ? ShellUtils.StringFromIdList(pidl) : null;
            }
            finally
            {
                // FreeCoTaskMem does nothing for a zero pointer, so a failed parse is fine here.
                Marshal.FreeCoTaskMem(pidl);
            }
        }

        /// <summary>
        /// Execute a pidl object.
        /// </summary>
        public bool Execute()
        {
            // Execute a copy, the shell call frees the id list it is given.
            return ShellUtils.ExecutePidl(ToString());
        }

        /// <summary>
        /// Gets the string version of the pidl.
        /// </summary>
        /// <returns>
        /// The round-trip ready base64-encoded pidl string.
        /// </returns>
        public override string ToString()
        {
            // Each call encodes the id list into a new base64 string.
            return _pidl == IntPtr.Zero ? string.Empty : ShellUtils.StringFromIdList(_pidl);
        }

        /// <summary>
        /// Gets the small image from the pidl.
        /// </summary>
        public Image Image
        {
            get
            {
                if (_smallImage == null) _smallImage = GetImage(SmallFlags);
                return _smallImage;
            }
        }

        /// <summary>
        /// Gets the large image form the pidl.
        /// </summary>
        public Image LargeImage
        {
            get
            {
                if (_largeImage == null) _largeImage = GetImage(LargeFlags);
                return _largeImage;
            }
        }

        /// <summary>
        /// Gets or sets the description for the resource identified.
        /// </summary>
        public string Description
        {
            get { return GetDescription(); }
            set { _description = value; }
        }

        /// <summary>
        /// Gets the location for the resource using the pidl.
        /// </summary>
        public string Location
        {
            get { return GetLocation(); }
        }

        /// <summary>
        /// Gets a value indicating if the pidl is valid.
        /// </summary>
        public bool Valid
        {
            get { return _pidl != IntPtr.Zero; }
        }
    }
}
