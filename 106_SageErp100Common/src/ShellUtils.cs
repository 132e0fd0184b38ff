using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using Newtonsoft.Json;

namespace Sage.Erp100.Common
{
    /// <summary>
    /// A JSON activity object from "UserActivityJsonArray" drag-n-drop.
    /// </summary>
    public class JsonActivity
    {
        [JsonProperty(PropertyName = "uri")]
        public string Uri { get; set; }

        [JsonProperty(PropertyName = "title")]
        public string Title { get; set; }
    }

    /// <summary>
    /// Useful shell utilities (using Shell32 mostly).
    /// </summary>
    public static class ShellUtils
    {
        internal static string UrlFileContent(string fileName)
        {
            // When no file is found, the input is returned unchanged rather than null.
            if (string.IsNullOrEmpty(fileName) || !File.Exists(fileName)) return fileName;

            try
            {
                using (var stream = new StreamReader(new FileStream(fileName, FileMode.Open, FileAccess.Read)))
                {
                    while (!stream.EndOfStream)
                    {
                        var line = stream.ReadLine();

                        if (string.IsNullOrEmpty(line)) continue;

                        var index = line.IndexOf("URL=", StringComparison.OrdinalIgnoreCase);

                        if (index < 0) continue; // Eh, keep looking, junk is being written to file sometimes.

                        // Everything after the first "URL=" on the first line that contains it is
                        // taken, trimmed.
                        return line.Substring(index + 4).Trim();
                    }
                }
            }
            catch (Exception)
            {
                return fileName;
            }

            return fileName;
        }

        internal static IntPtr IdListFromFileName(string fileName)
        {
            if (string.IsNullOrEmpty(fileName)) throw new ArgumentNullException("fileName");

            IntPtr result;
            uint sizeOut;

            // The caller owns the returned id list and must free it with FreeCoTaskMem.
            if (NativeMethods.SHParseDisplayName(fileName.ToLower(), IntPtr.Zero, out result, ShellFileGetAttributesOptions.FileSystem, out sizeOut) != NativeMethods.S_OK)
            {
                return IntPtr.Zero;
            }

            return result;
        }

        internal static IntPtr IdListFromString(string base64Pidl)
        {
            if (string.IsNullOrEmpty(base64Pidl)) throw new ArgumentNullException("base64Pidl");

            var buffer = Convert.FromBase64String(base64Pidl);
            var pidl = Marshal.AllocCoTaskMem(buffer.Length);
            Marshal.Copy(buffer, 0, pidl, buffer.Length);
            return pidl;
        }

        internal static string StringFromIdList(IntPtr pidl)
        {
            if (pidl == IntPtr.Zero) return null;

            var offset = 0;
            var len = 0;

            // Walks the SHITEMID entries by their 16-bit size prefixes until it reaches the zero
            // terminator. The copy adds 2 bytes for that terminator.
            do
            {
                len = (int)Marshal.ReadInt16(pidl, offset);
                offset += len;
            } while (len != 0);

            var buffer = new byte[offset + 2];
            Marshal.Copy(pidl, buffer, 0, buffer.Length);
            return Convert.ToBase64String(buffer);
        }

        private static bool IsIdListInBounds(byte[] raw, int offset)
        {
            if (offset < 0) return false;

            // Rejects offsets whose item chain runs past the buffer or has a size below 2, since
            // such a size would make the walk never advance.
            while (offset <= raw.Length - sizeof(short))
            {
                var len = BitConverter.ToUInt16(raw, offset);
                if (len == 0) return true;
                if (len < sizeof(short)) return false;
                offset += len;
            }

            return false;
        }

        private const string SystemDropFormat = "Shell IDList Array";

        /// <summary>
        /// Determine if this was a system drop operation.
        /// </summary>
        /// <param name="data">
        /// The data object.
        /// </param>
        /// <returns>
        /// True if a system drop else false.
        /// </returns>
        public static bool IsSystemDrop(IDataObject data)
        {
            // This is also true for any string that parses as a URI, which includes plain relative
            // text.
            return data.GetFormats().Contains(SystemDropFormat) || IsLinkDrop(data);
        }

        /// <summary>
        /// Determine if this was a link drop (URL).
        /// </summary>
        /// <param name="data">
        /// The data object.
        /// </param>
        /// <returns>
        /// True if this was a URL or .URL file drop else false.
        /// </returns>
        public static bool IsLinkDrop(IDataObject data)
        {
            if (data.GetDataPresent(DataFormats.FileDrop))
            {
                var fileDrops = data.GetData(DataFormats.FileDrop) as string[];
                if (fileDrops != null && fileDrops.Length > 0)
                {
                    var extension = Path.GetExtension(fileDrops[0]);
                    if (extension != null && extension.Equals(".url", StringComparison.OrdinalIgnoreCase)) return true;
                }
            }

            if (!data.GetDataPresent(DataFormats.StringFormat)) return false;

            var content = data.GetData(DataFormats.StringFormat) as string;
            if (content == null) return false;

            return Uri.IsWellFormedUriString(content, UriKind.RelativeOrAbsolute);
        }

        /// <summary>
        /// Many browsers support a JSON array drop (Edge Chromium).  This extracts the content in
        /// JSON format for link drops.
        /// </summary>
        /// <param name="data">
        /// The data object.
        /// </param>
        /// <returns>
        /// The JSON activity (parsed) or null.
        /// </returns>
        public static JsonActivity GetJsonLink(IDataObject data)
        {
            if (data.GetDataPresent("UserActivityJsonArray"))
            {
                var stream = (MemoryStream)data.GetData("UserActivityJsonArray");
                var jsonBytes = new byte[stream.Length];
                stream.Read(jsonBytes, 0, jsonBytes.Length);
                // The JSON is decoded as UTF-8 and read as an array; the first activity is returned.
                var activities = JsonConvert.DeserializeObject<List<JsonActivity>>(Encoding.UTF8.GetString(jsonBytes));
                return activities != null ? activities.FirstOrDefault() : null;
            }

            return null;
        }

        /// <summary>
        /// Get a link from either a "URL" string, or a local ".url" file.
        /// </summary>
        /// <param name="data">
        /// The data object.
        /// </param>
        /// <returns>
        /// The content of the ".url" file or the content if "URL" is given - or an empty string.
        /// </returns>
        public static string GetLink(IDataObject data)
        {
            if (data.GetDataPresent(DataFormats.FileDrop))
            {
                var fileDrops = data.GetData(DataFormats.FileDrop) as string[];
                if (fileDrops != null && fileDrops.Length > 0)
                {
                    var extension = Path.GetExtension(fileDrops[0]);
                    if (extension != null && extension.Equals(".url", StringComparison.OrdinalIgnoreCase)) return UrlFileContent(fileDrops[0]);
                }
            }

            if (!data.GetDataPresent(DataFormats.StringFormat)) return string.Empty;

            var content = data.GetData(DataFormats.StringFormat) as string;
            if (content == null) return string.Empty;

            return Uri.IsWellFormedUriString(content, UriKind.RelativeOrAbsolute) ? content : string.Empty;
        }

        /// <summary>
        /// Get a list of pidl's from an object (like a multi drop operation).
        /// </summary>
        /// <param name="data">
        /// The data object - an empty list is returned if null.
        /// </param>
        /// <returns>
        /// A list of pidl's.
        /// </returns>
        public static IList<PidlObject> GetPidl(IDataObject data)
        {
            var pidls = new List<PidlObject>();
            if (data == null) return pidls;

            var stream = (MemoryStream)data.GetData(SystemDropFormat);
            if (stream == null) return pidls;

            using (stream)
            {
                var raw = stream.ToArray();
                // Needs at least the count and the parent offset, which is 8 bytes.
                if (raw.Length < 2 * sizeof(int)) return pidls;

                var head = Marshal.AllocHGlobal(raw.Length);

                try
                {
                    Marshal.Copy(raw, 0, head, raw.Length);

                    // First item is number of items.
                    var count = (uint)Marshal.ReadInt32(head);
                    // Rejects counts whose offset table would not fit in the buffer after the two
                    // header ints.
                    if (count > (uint)(raw.Length / sizeof(int) - 2)) return pidls;

                    // Second item is parent folder offset
                    var index = sizeof(int); // Second item is offset to parent folder

                    // Calculate address of the parent folder.
                    var parentOffset = Marshal.ReadInt32(head, index);
                    // The whole drop is dropped if the parent id list is malformed.
                    if (!IsIdListInBounds(raw, parentOffset)) return pidls;

                    // Offsets are relative to the start of the CIDA buffer.
                    var parent = IntPtr.Add(head, parentOffset);

                    // Each additional one is a drop item.
                    for (var i = 1; i <= count; i++)
                    {
                        // Advance the pointer to get this drop item offset
                        index += sizeof(int);

                        // Calculate address of the drop item.
                        var itemOffset = Marshal.ReadInt32(head, index);
                        // Malformed items are skipped while the valid items in the drop are kept.
                        if (!IsIdListInBounds(raw, itemOffset)) continue;

                        var item = IntPtr.Add(head, itemOffset);

                        // PIDLs are offsets from desktop, but our drop data give us offsets from parent folder,
                        // so we need to combine the parent folder PIDL with the drop PIDL for each.
                        var name = NativeMethods.ILCombine(parent, item);

                        try
                        {
                            // The combined list is copied out through base64, so it can be freed
                            // right away with ILFree.
                            pidls.Add(new PidlObject(StringFromIdList(name)));
                        }
                        finally
                        {
                            NativeMethods.ILFree(name);
                        }
                    }

                    return pidls;
                }
                finally
                {
                    // The list is copied to unmanaged memory because the shell helpers take
                    // pointers; the copy is freed on every return path.
                    Marshal.FreeHGlobal(head);
                }
            }
        }

        /// <summary>
        /// Execute a given pidl (item identified list).
        /// </summary>
        /// <param name="pidl">
        /// The pidl structure to execute (use ShellIdList from string first).
        /// </param>
        /// <returns>
        /// True on success otherwise false.
        /// </returns>
        public static bool ExecutePidl(IntPtr pidl)
        {
            if (pidl == IntPtr.Zero) throw new ArgumentNullException("pidl");

            try
            {
                var structure = new SHELLEXECUTEINFO();
                structure.cbSize = Marshal.SizeOf(structure);
                // The id list identifies the item, and INVOKEIDLIST lets the shell choose its
                // default verb.
                structure.fMask = NativeMethods.SEE_MASK_FLAG_DDEWAIT | NativeMethods.SEE_MASK_INVOKEIDLIST | NativeMethods.SEE_MASK_IDLIST;
                structure.lpIDList = pidl;
                structure.lpVerb = null; // Search for the appropriate verb.
                structure.nShow = 1; // SW_SHOW - may need foreground later.

                try
                {
                    if (!NativeMethods.ShellExecuteEx(ref structure))
                    {
                        MessageBox.Show("Failed to open");
                    }

                    // A failed ShellExecuteEx still returns true once its message is shown; false
                    // only means an exception was thrown.
                    return true;
                }
                catch (Exception)
                {
                    return false;
                }
            }
            finally
            {
                // This overload always frees the id list, so callers must pass a copy they own.
                Marshal.FreeCoTaskMem(pidl);
            }
        }

        /// <summary>
        /// Execute a given pidl (item identified list).
        /// </summary>
        /// <param name="base64Pidl">
        /// The pidl structure to execute (use ShellIdList from string first).
        /// </param>
        /// <returns>
        /// True on success otherwise false.
        /// </returns>
        public static bool ExecutePidl(string base64Pidl)
        {
            if (string.IsNullOrEmpty(base64Pidl)) throw new ArgumentNullException("base64Pidl");

            // A new copy is allocated here, which the overload below frees.
            var pidl = IdListFromString(base64Pidl);

            return pidl != IntPtr.Zero && ExecutePidl(pidl);
        }
    }
}
