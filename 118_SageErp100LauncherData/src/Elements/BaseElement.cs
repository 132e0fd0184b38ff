/*
 * Base for every launcher menu entry. It holds the shared fields, the parent and child links of
 * the menu tree, and the parsing, copying, searching and UI binding used by each element kind.
 * Parse handles the "space" marker itself and hands other lines, split on ';', to the subclass's
 * LoadValues. Any exception there marks the element as ElementType.Exception instead of
 * propagating. LoadElementFile supplies the lines that the subclasses' loaders parse. Properties
 * marked JsonIgnore stay out of saved JSON.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;
using log4net;
using Newtonsoft.Json;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data.Elements {
    public abstract class BaseElement : ILauncherElement {
        /// <summary>
        /// Created lazily by the Children getter, so Children never returns null even when this
        /// field is null.
        /// </summary>
        private List<ILauncherElement> _children;
        private bool _enabled = true;
        [JsonIgnore]
        public ILauncherElement Parent { get; set; }
        public string TaskCommand { get; set; }
        public string Id { get; set; }
        [JsonIgnore]
        public int NaturalOrder { get; set; }
        public ElementType ElementType { get; set; }
        public List<ILauncherElement> Children {
            get {
                return _children ?? (_children = new List<ILauncherElement>());
            }
            // Assigning a list points each child's Parent at this element. Assigning null clears
            // the list, and the next read creates an empty one.
            set {
                _children = value;
                if (_children == null) {
                    return;
                }
                foreach (var child in Children) {
                    child.Parent = this;
                }
            }
        }
        public bool HasChildren {
            get {
                return Children != null && Children.Count > 0;
            }
        }
        public bool IsUserDefined { get; set; }
        public string ImageId { get; set; }
        public string Description { get; set; }
        public string SubDescription { get; set; }
        public bool CanModify {
            get {
                return _canModify;
            }
            set {
                _canModify = value;
            }
        }
        public virtual string TipContent { get; set; }
        [JsonIgnore]
        public virtual bool Enabled {
            get {
                return _enabled;
            }
            set {
                _enabled = value;
            }
        }
        [JsonIgnore]
        public bool Expanded { get; set; }
        public bool LaunchExternal { get; set; }
        [JsonIgnore]
        public virtual bool Visible {
            get {
                return _visible;
            }
            set {
                _visible = value;
            }
        }
        /// <summary>
        /// Uses at most two ancestor levels. A parent "Tasks" under "Reports" gives "Located in
        /// Reports Tasks menu.", a parent "Tasks" alone gives "Located in Tasks.", and a top-level
        /// element gives an empty string.
        /// </summary>
        [JsonIgnore]
        public string Location {
            get {
                var parent = Parent;
                if (parent == null) {
                    return String.Empty;
                }
                if (parent.Parent != null) {
                    return String.Format("Located in {0} {1} menu.", parent.Parent.Description, parent.Description);
                }
                return String.Format("Located in {0}.", parent.Description);
            }
        }
        /// <summary>
        /// Elements start visible and modifiable until a caller changes them.
        /// </summary>
        private bool _visible = true;
        private bool _canModify = true;
        /// <summary>
        /// Sets a public instance property by case-insensitive name through reflection, so one call
        /// suits components with different property sets. A missing property, or an exception from
        /// the setter, is silently ignored.
        /// </summary>
        private static void SetProperty(Component obj, string propertyName, object propertyValue) {
            if (obj == null) {
                throw new ArgumentNullException("obj");
            }
            if (String.IsNullOrEmpty(propertyName)) {
                throw new ArgumentNullException("propertyName");
            }
            var property = obj.GetType().GetProperty(propertyName, BindingFlags.Public | BindingFlags.Instance | BindingFlags.IgnoreCase);
            if (property == null) {
                return;
            }
            try {
                property.SetValue(obj, propertyValue);
            } catch (Exception) { }
        }
        public virtual void Parse(string value, ILog logger = null) {
            try {
                if (String.IsNullOrEmpty(value)) {
                    throw new ArgumentNullException("value");
                }
                // Only an exact, case-insensitive "space" line is a spacer. A spacer needs no
                // fields and skips LoadValues.
                if (value.Equals(ElementTag.Space, StringComparison.OrdinalIgnoreCase)) {
                    ElementType = ElementType.Space;
                    return;
                }
                LoadValues(value.Split(ElementTag.CommentChars));
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in BaseElement.Parse({0})", value), ex);
                }
                ElementType = ElementType.Exception;
            }
        }
        /// <summary>
        /// Receives the ';'-separated fields of one line. Implementations throw to reject the line.
        /// </summary>
        protected abstract void LoadValues(string[] values);
        /// <summary>
        /// Copies only data fields. Parent, Children, Enabled, Visible, Expanded, CanModify and
        /// TipContent keep their current values.
        /// </summary>
        public virtual void CopyFrom(ILauncherElement source) {
            if (source == null) {
                return;
            }
            Id = source.Id;
            ImageId = source.ImageId;
            NaturalOrder = source.NaturalOrder;
            TaskCommand = source.TaskCommand;
            ElementType = source.ElementType;
            Description = source.Description;
            SubDescription = source.SubDescription;
            IsUserDefined = source.IsUserDefined;
            LaunchExternal = source.LaunchExternal;
        }
        public override string ToString() {
            return Description;
        }
        /// <summary>
        /// Builds a backslash path from the root down. An element "Post" under "Tasks" under
        /// "Reports" yields "Reports\Tasks\Post".
        /// </summary>
        public string ElementPath() {
            var result = new List<string>();
            result.Insert(0, Description);
            var node = Parent;
            while (node != null) {
                result.Insert(0, node.Description);
                node = node.Parent;
            }
            return String.Join("\\", result.ToArray());
        }
        /// <summary>
        /// Hashes the UTF-8 bytes with MD5 and uses the 16-byte hash as a Guid, so equal strings
        /// always give equal ids. Null and empty input are both hashed as "Empty" and so share one
        /// id.
        /// </summary>
        public static Guid StringToGuid(string value) {
            if (String.IsNullOrEmpty(value)) {
                value = "Empty";
            }
            using (var md5Hash = MD5.Create()) {
                return new Guid(md5Hash.ComputeHash(Encoding.UTF8.GetBytes(value)));
            }
        }
        /// <summary>
        /// Reads the named file from the launcher folder, line by line. Any error, such as a
        /// missing file, is logged when a logger is given and returns an empty list rather than a
        /// partial one.
        /// </summary>
        public static IList<string> LoadElementFile(string fileName, ILog logger = null) {
            var list = new List<string>();
            try {
                using (var reader = new StreamReader(new FileStream(Path.Combine(PathingUtils.Launcher, fileName), FileMode.Open, FileAccess.Read))) {
                    while (!reader.EndOfStream) {
                        var line = reader.ReadLine();
                        // The empty and comment checks run before trimming, so a whitespace-only
                        // line is kept as an empty string and an indented ';' line is kept.
                        if (!String.IsNullOrEmpty(line) && !line.StartsWith(ElementTag.Comment)) {
                            list.Add(line.Trim());
                        }
                    }
                }
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in LoadElementFile({0})", fileName), ex);
                }
                list.Clear();
            }
            return list;
        }
        /// <summary>
        /// Case-insensitive substring search over this element and then its descendants,
        /// depth-first. FindType picks whether Id, Description or either one counts. An unlisted
        /// FindType checks only the children.
        /// </summary>
        public ILauncherElement Find(string findValue, FindType findType) {
            if (String.IsNullOrEmpty(findValue)) {
                return null;
            }
            switch (findType) {
                case FindType.TaskId:
                    if (!String.IsNullOrEmpty(Id) && Id.ToLower().Contains(findValue.ToLower())) {
                        return this;
                    }
                    break;
                case FindType.Description:
                    if (!String.IsNullOrEmpty(Description) && Description.ToLower().Contains(findValue.ToLower())) {
                        return this;
                    }
                    break;
                case FindType.Any:
                    if (!String.IsNullOrEmpty(Id) && Id.ToLower().Contains(findValue.ToLower())) {
                        return this;
                    }
                    if (!String.IsNullOrEmpty(Description) && Description.ToLower().Contains(findValue.ToLower())) {
                        return this;
                    }
                    break;
            }
            var children = Children;
            if (children == null) {
                return null;
            }
            // Select and FirstOrDefault are lazy, so the remaining children are not searched once
            // one subtree returns a match.
            return children.Select(child => child.Find(findValue, findType)).FirstOrDefault(node => node != null);
        }
        /// <summary>
        /// Copies caption, enabled and visible state, image indexes and drag permission onto a UI
        /// component by property name, skipping properties the component lacks. Tag receives the
        /// element itself, so the component leads back to its data. A null component gives null;
        /// otherwise the same component is returned.
        /// </summary>
        public T AttachUi<T>(T uiElement) where T : Component {
            if (uiElement == null) {
                return null;
            }
            SetProperty(uiElement, ElementProperty.Caption, Description);
            SetProperty(uiElement, ElementProperty.Enabled, Enabled);
            SetProperty(uiElement, ElementProperty.Visible, Visible);
            SetProperty(uiElement, ElementProperty.ImageIndex, ImageUtils.SmallImageIndex(ImageId));
            SetProperty(uiElement, ElementProperty.SmallImageIndex, ImageUtils.SmallImageIndex(ImageId));
            SetProperty(uiElement, ElementProperty.LargeImageIndex, ImageUtils.LargeImageIndex(ImageId));
            SetProperty(uiElement, ElementProperty.CanDrag, CanModify);
            SetProperty(uiElement, ElementProperty.Tag, this);
            return uiElement;
        }
    }
}
