/*
 * Gathers Classic Desktop customizations from disk and merges the ones the user picks into a
 * favorites list that a running Launcher is told to pick up. The constructor fills three lists:
 * public My Tasks from an INI file on the server path, then private My Tasks and custom buttons
 * from per-user folders under the Launcher directory. Each entry is parsed by its type marker into
 * a task, program or ID-list element, and sections or buttons are grouped under folder elements.
 * On Import, the Launcher is signalled to save, favorites.json is read, the checked lists are
 * appended after spacers, the result is written to favorites.import.json, and the Launcher is
 * signalled again.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DevExpress.LookAndFeel;
using DevExpress.XtraEditors;
using Microsoft.Win32;
using Newtonsoft.Json;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data;
using Sage.Erp100.Launcher.Data.Elements;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.State;
using Sage.Erp100.Native;
using Sage.Erp100.Native.Constants;

namespace Sage.Erp100.Launcher.Import
{
    /// <summary>
    /// Provide a form to import the Classic Desktop Task
    /// and Button Bar customizations into the Launcher.
    /// </summary>
    public partial class ImportForm : XtraForm
    {
        #region Class Constants

        private const string OdbcSubKey = @"Software\ODBC\ODBC.INI\SOTAMAS90";
        private const string PublicTaskFile = "mnutaskp.ini";
        private const string PrivateTaskFile = "mnutasks.ini";
        private const string CustomButtonFile = "mnucbtn.txt";
        private const string SystemPath = "MAS_SYSTEM";
        private const string SotaIni = "sota.ini";
        private const string ServersSection = "servers";
        private const string RootName = "MAS90RootDirectory";
        private const string PathName = "path";
        /// <summary>
        /// A key equal to this string is skipped in every My Tasks section and never becomes an
        /// element.
        /// </summary>
        private const string DateTimeKey = "ÿ";

        #endregion

        #region Class Data Members

        /// <summary>
        /// The three lists are filled once from the constructor; on Import only the lists whose
        /// check box is ticked are appended, and the same element instances are reused.
        /// </summary>
        readonly IList<FavoriteElement> _customButtons = new List<FavoriteElement>();
        readonly IList<FavoriteElement> _publicTasks = new List<FavoriteElement>();
        readonly IList<FavoriteElement> _privateTasks = new List<FavoriteElement>();

        #endregion

        #region Local Data Members

        /// <summary>
        /// In the code here this is read only to get the skin name when the form loads.
        /// </summary>
        private UiState _state;

        #endregion

        #region Construction

        public ImportForm()
        {
            // Must run before LoadCustomizations, which sets the Enabled and Checked state of the
            // designer-created check boxes and Import button.
            InitializeComponent();

            // Populate the customizations.
            LoadCustomizations();
        }

        #endregion

        #region Private Methods

        /// <summary>
        /// Each failure case returns MAS_SYSTEM under PathingUtils.Server: no sota.ini in the
        /// Launcher folder, a blank key "1" in the servers section, or no non-empty "path" entry in
        /// that value.
        /// </summary>
        private static string GetServerPathFromIni()
        {
            string ini = Path.Combine(PathingUtils.Launcher, SotaIni);
            if (!File.Exists(ini))
            {
                return Path.Combine(PathingUtils.Server, SystemPath);
            }

            IniFile iniFile = new IniFile(ini);
            string value = iniFile[ServersSection]["1"];

            if (string.IsNullOrWhiteSpace(value))
            {
                return Path.Combine(PathingUtils.Server, SystemPath);
            }

            // The raw value of key "1" is parsed into name/value pairs so that its "path" entry
            // can be looked up.
            NameValuePairs servers = new NameValuePairs { Value = value };
            if (!string.IsNullOrEmpty(servers[PathName]))
            {
                return Path.Combine(servers[PathName].Trim(), SystemPath);
            }

            return Path.Combine(PathingUtils.Server, SystemPath);
        }

        /// <summary>
        /// If the ODBC subkey is absent, OpenSubKey returns null and the GetValue call throws, so
        /// that case and any other registry failure reach the catch and fall back to the INI
        /// lookup.
        /// </summary>
        private static string GetServerPath()
        {
            try
            {
                using (var key = Registry.CurrentUser.OpenSubKey(OdbcSubKey, false))
                {
                    string value = key.GetValue(RootName, String.Empty) as string;
                    if (string.IsNullOrEmpty(value))
                    {
                        return GetServerPathFromIni();
                    }

                    return Path.Combine(value, SystemPath);
                }
            }
            catch
            {
                return GetServerPathFromIni();
            }
        }

        /// <summary>
        /// Blank input and any code not listed below keep the default "G"; for example "23" gives
        /// "R" and "99" gives "G".
        /// </summary>
        private static string GetImageId(string value)
        {
            string id = "G";
            if (string.IsNullOrWhiteSpace(value))
            {
                return id;
            }

            switch (value)
            {
                case "15":
                    id = "helptask";
                    break;

                case "19":
                    id = "html";
                    break;

                case "21":
                    id = "G";
                    break;

                case "23":
                    id = "R";
                    break;

                case "25":
                    id = "V";
                    break;

                case "39":
                    id = "X";
                    break;
            }

            return id;
        }

        /// <summary>
        /// Every element gets a new GUID in "N" format (32 hex digits, no hyphens) as its Id, so
        /// importing the same data twice gives distinct elements.
        /// </summary>
        private static FavoriteElement BuildElement(string name, string tip)
        {
            return new FavoriteElement
            {
                Id = Guid.NewGuid().ToString("N"),
                Description = name,
                TipContent = tip,
                IsUserDefined = true
            };
        }

        private static FavoriteElement BuildFolderElement(string name)
        {
            return new FavoriteElement
            {
                Id = Guid.NewGuid().ToString("N"),
                Description = name,
                ElementType = ElementType.Folder,
                ImageId = "folder",
                IsUserDefined = true
            };
        }

        /// <summary>
        /// Returns null for a null element, a blank value or a value made only of semicolons.
        /// Parsing "xABC;23" gives the parts "xABC" and "23": the first character is dropped and
        /// filler characters trimmed, so the command is "ABC", and "23" maps to image "R". With no
        /// second part the image is "G".
        /// </summary>
        private static FavoriteElement BuildTaskElement(FavoriteElement element, string value)
        {
            if ((element == null) || string.IsNullOrWhiteSpace(value))
            {
                return null;
            }

            string[] parts = value.Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
            if (parts.Length < 1)
            {
                return null;
            }

            element.ElementType = ElementType.Task;
            element.ImageId = parts.Length >= 2 ? GetImageId(parts[1]) : "G";
            // Substring(1) drops the first character of the first part; a one-character first part
            // leaves an empty command.
            element.TaskCommand = parts[0].Substring(1).TrimStart(ElementTag.FillerChars);

            return element;
        }

        /// <summary>
        /// Values ending in .html or .htm (any case) become Program elements; anything else goes to
        /// the ID-list path, which returns null unless the value names an existing file.
        /// </summary>
        private static FavoriteElement BuildProgramElement(FavoriteElement element, string value)
        {
            if ((element == null) || string.IsNullOrWhiteSpace(value))
            {
                return null;
            }

            if (value.EndsWith(".html", StringComparison.OrdinalIgnoreCase) ||
                value.EndsWith(".htm", StringComparison.OrdinalIgnoreCase))
            {
                element.ElementType = ElementType.Program;
                element.ImageId = "html";
                element.TaskCommand = value;

                return element;
            }

            return BuildIdListElement(element, value);
        }

        private static FavoriteElement BuildIdListElement(FavoriteElement element, string value)
        {
            // The file must exist, so links to moved or deleted files are dropped rather than
            // imported.
            if ((element == null) || string.IsNullOrWhiteSpace(value) || !File.Exists(value))
            {
                return null;
            }

            element.ElementType = ElementType.IdList;
            // The image key is the element's own Id.
            element.ImageId = element.Id;
            element.TaskCommand = PidlObject.GetPidl(value);

            return element;
        }

        /// <summary>
        /// Every subdirectory of the Launcher folder is checked for a subfolder named after the
        /// current Windows user, and both files are read from each match, so entries from several
        /// matches are combined.
        /// </summary>
        private void LoadPrivateTasks()
        {
            string[] users = Directory.GetDirectories(PathingUtils.Launcher);
            string name = Environment.UserName;

            foreach (string user in users)
            {
                string folder = Path.Combine(user, name);
                if (!Directory.Exists(folder))
                {
                    continue;
                }

                LoadPrivateMyTasks(Path.Combine(folder, PrivateTaskFile));
                LoadCustomButtonTasks(Path.Combine(folder, CustomButtonFile));
            }

            // Group the custom buttons into a folder.
            if (_customButtons.Count > 0)
            {
                // After this block _customButtons holds a single folder, so the count checks made
                // later only tell whether any button was found.
                var folder = BuildFolderElement("Custom Buttons");
                foreach (var custom in _customButtons)
                {
                    folder.Children.Add(custom);
                }

                _customButtons.Clear();
                _customButtons.Add(folder);
            }
        }

        /// <summary>
        /// Each line is split on ';' without removing empty fields and needs at least three fields
        /// (name, type, target), with an optional fourth giving the image code. Types are TASK,
        /// FILE or LINK, compared ignoring case; any other type, or a target that does not build,
        /// skips the line.
        /// </summary>
        private void LoadCustomButtonTasks(string fileName)
        {
            if (string.IsNullOrWhiteSpace(fileName) || !File.Exists(fileName))
            {
                return;
            }

            string folder = Path.GetDirectoryName(fileName);
            using (StreamReader stream = new StreamReader(fileName))
            {
                while (!stream.EndOfStream)
                {
                    string line = stream.ReadLine();
                    string[] parts = line?.Split(new[] { ';' });

                    if ((parts == null) || (parts.Length < 3))
                    {
                        continue;
                    }

                    var element = BuildElement(parts[0], "Imported from custom buttons.");
                    if (parts[1].Equals("TASK", StringComparison.OrdinalIgnoreCase))
                    {
                        element = BuildTaskElement(element, parts[2]);
                        if ((element != null) && parts.Length >= 4)
                        {
                            // A fourth field replaces the image already chosen by
                            // BuildTaskElement.
                            element.ImageId = GetImageId(parts[3]);
                        }
                    }
                    else if (parts[1].Equals("FILE", StringComparison.OrdinalIgnoreCase))
                    {
                        element = BuildProgramElement(element, parts[2]);
                    }
                    else if (parts[1].Equals("LINK", StringComparison.OrdinalIgnoreCase))
                    {
                        // LINK targets are taken as relative to the folder that holds the button
                        // file.
                        element = BuildIdListElement(element, Path.Combine(folder, parts[2]));
                    }
                    else
                    {
                        element = null;
                    }

                    if (element != null)
                    {
                        _customButtons.Add(element);
                    }
                }
            }
        }

        /// <summary>
        /// Every INI section becomes a folder that is added even if none of its entries build, so
        /// an empty folder can be imported. An entry value needs a marker character plus at least
        /// one more: '#' for a task, '*' for a program or HTML file, '@' for a file link; the
        /// marker is stripped before building.
        /// </summary>
        private void LoadPrivateMyTasks(string fileName)
        {
            if (string.IsNullOrWhiteSpace(fileName) || !File.Exists(fileName))
            {
                return;
            }

            IniFile ini = new IniFile(fileName);

            foreach (var section in ini.Sections)
            {
                var folder = BuildFolderElement(section.SectionName);
                _privateTasks.Add(folder);

                foreach (string key in section.Keys)
                {
                    if (key.Equals(DateTimeKey))
                    {
                        continue;
                    }

                    var element = BuildElement(key, "Imported from private My Tasks.");
                    string value = section[key];

                    // A one-character value is only a marker with nothing after it.
                    if (string.IsNullOrEmpty(value) || (value.Length < 2))
                    {
                        continue;
                    }

                    if (value.StartsWith("#"))
                    {
                        element = BuildTaskElement(element, value.Substring(1));
                    }
                    else if (value.StartsWith("*"))
                    {
                        element = BuildProgramElement(element, value.Substring(1));
                    }
                    else if (value.StartsWith("@"))
                    {
                        element = BuildIdListElement(element, value.Substring(1));
                    }
                    else
                    {
                        element = null;
                    }

                    if (element != null)
                    {
                        folder.Children.Add(element);
                    }
                }
            }
        }

        /// <summary>
        /// Follows the same section and entry rules as the private file but knows only the '#' and
        /// '*' markers, so '@' entries are dropped here.
        /// </summary>
        private void LoadPublicMyTasks()
        {
            string ini = Path.Combine(GetServerPath(), PublicTaskFile);
            if (!File.Exists(ini))
            {
                return;
            }

            IniFile iniFile = new IniFile(ini);

            foreach (var section in iniFile.Sections)
            {
                var folder = BuildFolderElement(section.SectionName);
                _publicTasks.Add(folder);

                foreach (string key in section.Keys)
                {
                    if (key.Equals(DateTimeKey))
                    {
                        continue;
                    }

                    var element = BuildElement(key, "Imported from public My Tasks.");
                    string value = section[key];

                    if (string.IsNullOrEmpty(value) || (value.Length < 2))
                    {
                        continue;
                    }

                    if (value.StartsWith("#"))
                    {
                        element = BuildTaskElement(element, value.Substring(1));
                    }
                    else if (value.StartsWith("*"))
                    {
                        element = BuildProgramElement(element, value.Substring(1));
                    }
                    else
                    {
                        element = null;
                    }

                    if (element != null)
                    {
                        folder.Children.Add(element);
                    }
                }
            }
        }

        /// <summary>
        /// Public tasks load before private ones, and LoadPrivateTasks also fills the custom
        /// buttons. A check box whose list is empty is disabled and unchecked, so it cannot be
        /// chosen.
        /// </summary>
        private void LoadCustomizations()
        {
            // Populate the customizations.
            LoadPublicMyTasks();
            LoadPrivateTasks();

            // Set up and enable the user interface.
            bool hasButtons = _customButtons.Count > 0;
            bool hasPublic = _publicTasks.Count > 0;
            bool hasPrivate = _privateTasks.Count > 0;

            cbButtons.Enabled = hasButtons;
            cbPublic.Enabled = hasPublic;
            cbPrivate.Enabled = hasPrivate;

            // Setting Checked raises OnCheckChange, which recomputes the Import button state as it
            // goes; the final assignment below gives the same result once all three are set.
            cbButtons.Checked = hasButtons;
            cbPublic.Checked = hasPublic;
            cbPrivate.Checked = hasPrivate;

            btnImport.Enabled = hasButtons || hasPublic || hasPrivate;
        }

        #endregion

        #region Freeloaded Functions

        /// <summary>
        /// Enumerates windows and reads each one's "LauncherHandle" property as a window handle;
        /// only the first window with a non-zero value gets the message. SendMessage waits until
        /// the target has handled it, so the favorites read that follows comes after the Launcher
        /// has processed this request.
        /// </summary>
        private static void ForceLauncherSave()
        {
            IntPtr[] windows = NativeMethods.EnumWindows();

            foreach (var window in windows)
            {
                IntPtr pointer = NativeMethods.GetProp(window, "LauncherHandle");
                if (pointer == IntPtr.Zero)
                {
                    continue;
                }

                NativeMethods.SendMessage(pointer, WM.WM_USER, new IntPtr(302), IntPtr.Zero);
                break;
            }
        }

        /// <summary>
        /// Uses the same window search as ForceLauncherSave but sends wParam 303 instead of 302.
        /// </summary>
        private static void ForceLauncherUpdate()
        {
            IntPtr[] windows = NativeMethods.EnumWindows();

            foreach (var window in windows)
            {
                IntPtr pointer = NativeMethods.GetProp(window, "LauncherHandle");
                if (pointer == IntPtr.Zero)
                {
                    continue;
                }

                NativeMethods.SendMessage(pointer, WM.WM_USER, new IntPtr(303), IntPtr.Zero);
                break;
            }
        }

        /// <summary>
        /// Adds nothing to an empty list and never puts two spacers in a row: [A] becomes [A,
        /// spacer], and [A, spacer] stays unchanged.
        /// </summary>
        private static void AddSpacerElement(IList<FavoriteElement> elementList)
        {
            if ((elementList == null) || (elementList.Count == 0))
            {
                return;
            }

            var last = elementList.LastOrDefault();
            if ((last != null) && (last.ElementType != ElementType.Spacer))
            {
                elementList.Add(new FavoriteElement { Id = Guid.NewGuid().ToString("N"), ElementType = ElementType.Spacer });
            }
        }

        #endregion

        #region Event Handling

        /// <summary>
        /// Runs after the constructor, so the customizations are already loaded when the skin is
        /// applied.
        /// </summary>
        private void OnImportFormLoad(object sender, EventArgs e)
        {
            // Load the saved settings from the state file.
            _state = new UiState(true, false);

            // Set the skin.
            UserLookAndFeel.Default.SkinName = _state.SkinName;
        }

        /// <summary>
        /// Import is enabled while at least one check box is ticked.
        /// </summary>
        private void OnCheckChange(object sender, EventArgs e)
        {
            btnImport.Enabled = cbButtons.Checked || cbPublic.Checked || cbPrivate.Checked;
        }

        /// <summary>
        /// The merged list goes to favorites.import.json; favorites.json is only read. The Import
        /// button stays disabled afterwards and the form stays open, so one click makes one import.
        /// </summary>
        private void OnImportClick(object sender, EventArgs e)
        {
            string favorites = Path.Combine(PathingUtils.User, "favorites.json");
            string import = Path.Combine(PathingUtils.User, "favorites.import.json");
            var fileValue = new List<FavoriteElement>();

            btnImport.Enabled = false;

            try
            {
                // Try to force a favorites save.
                ForceLauncherSave();

                // Deserialize the current favorites list.
                if (File.Exists(favorites))
                {
                    using (StreamReader stream = new StreamReader(favorites))
                    {
                        ElementSerializer serializer = new ElementSerializer(typeof(FavoriteElement));
                        // The same ElementSerializer binder and TypeNameHandling.Objects are used
                        // for reading and writing, so element type names written here are read the
                        // same way.
                        fileValue = JsonConvert.DeserializeObject<List<FavoriteElement>>(stream.ReadToEnd(), new JsonSerializerSettings
                        {
                            TypeNameHandling = TypeNameHandling.Objects,
                            SerializationBinder = serializer
                        });
                    }
                }

                //  Add the imported items.
                if (cbButtons.Checked && (_customButtons.Count > 0))
                {
                    // A spacer goes in before each imported group whenever the list already has
                    // content and does not end with a spacer.
                    AddSpacerElement(fileValue);
                    foreach (var custom in _customButtons)
                    {
                        fileValue.Add(custom);
                    }
                }

                if (cbPublic.Checked && (_publicTasks.Count > 0))
                {
                    AddSpacerElement(fileValue);
                    foreach (var pub in _publicTasks)
                    {
                        fileValue.Add(pub);
                    }
                }

                if (cbPrivate.Checked && (_privateTasks.Count > 0))
                {
                    AddSpacerElement(fileValue);
                    foreach (var priv in _privateTasks)
                    {
                        fileValue.Add(priv);
                    }
                }

                // Save the resulting list to the favorites import file.
                using (StreamWriter stream = new StreamWriter(import, false))
                {
                    ElementSerializer serializer = new ElementSerializer(typeof(FavoriteElement));
                    string combined = JsonConvert.SerializeObject(fileValue, new JsonSerializerSettings
                    {
                        TypeNameHandling = TypeNameHandling.Objects,
                        SerializationBinder = serializer
                    });

                    stream.Write(combined);
                }

                // Command the Launcher to re-read the import file and update its item list.
                ForceLauncherUpdate();
            }
            catch
            {
                // Don't do anything.
            }
        }

        private void OnCancelClick(object sender, EventArgs e)
        {
            Close();
        }

        #endregion
    }
}
