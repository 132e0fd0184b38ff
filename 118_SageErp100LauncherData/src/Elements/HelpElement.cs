/*
 * Turns the help menu definition into top-level menus of help entries, walking the lines the same
 * way the file menu loader does. Entries have up to four ';' fields: caption, target, an optional
 * image name and an optional sub-description. Targets are kept exactly as written, with no path
 * resolution and no trimming of leading zeros. A target that does not parse as an integer, or that
 * parses to -1, gives a Link. Any other integer gives a Task.
 */
using log4net;
using System;
using System.Collections.Generic;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data.Elements {
    public sealed class HelpElement : BaseElement {
        private void ParseMenu(string value) {
            if (String.IsNullOrEmpty(value)) {
                throw new ArgumentNullException("value");
            }
            ElementType = ElementType.Menu;
            // Clearing Parent keeps a new menu from nesting under the menu that is still open.
            Parent = null;
            Children = new List<ILauncherElement>();
            ImageId = "folder";
            Description = value;
            Id = TaskCommand = String.Empty;
        }
        private void ParseTask(string value) {
            if (String.IsNullOrEmpty(value)) {
                throw new ArgumentNullException("value");
            }
            // Limiting the split to four parts keeps any further ';' characters inside the
            // sub-description.
            var fields = value.Split(ElementTag.CommentChars, 4);
            if (fields.Length > 4 || fields.Length < 2) {
                throw new ArgumentOutOfRangeException("value");
            }
            int linkValue;
            if (!Int32.TryParse(fields[1], out linkValue)) {
                linkValue = -1;
            }
            // The help entry attaches to its menu only after the field count check, so a line
            // rejected there never enters the menu.
            if (Parent != null) {
                Parent.Children.Add(this);
            }
            Description = fields[0];
            ElementType = linkValue == -1 ? ElementType.Link : ElementType.Task;
            Id = TaskCommand = fields[1];
            // "Guide;guide.htm" gives a Link with image "html". "Help Topic;12" gives a Task with
            // Id "12" and image "helptask".
            ImageId = ElementType == ElementType.Link ? "html" : "helptask";
            if (fields.Length < 3) {
                return;
            }
            int imageIndex;
            // A numeric third field keeps the default image, and only a non-numeric one replaces
            // it. For example "3" keeps "helptask", while "book" sets ImageId to "book".
            if (!Int32.TryParse(fields[2], out imageIndex)) {
                ImageId = fields[2];
            }
            if (fields.Length == 4) {
                SubDescription = fields[3];
            }
        }
        public override void Parse(string value, ILog logger = null) {
            try {
                if (String.IsNullOrEmpty(value)) {
                    throw new ArgumentNullException("value");
                }
                Enabled = true;
                if (value.Equals(ElementTag.Space, StringComparison.OrdinalIgnoreCase)) {
                    ElementType = ElementType.Space;
                    return;
                }
                if (value.StartsWith(ElementTag.Menu, StringComparison.OrdinalIgnoreCase)) {
                    ParseMenu(value.Substring(5));
                    return;
                }
                ParseTask(value);
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in HelpElement.Parse({0})", value), ex);
                }
                ElementType = ElementType.Exception;
            }
        }
        protected override void LoadValues(string[] values) {
            throw new NotSupportedException();
        }
        public HelpElement(string value, ILog logger = null) {
            Parse(value, logger);
        }
        public HelpElement(ILauncherElement parent) {
            Parent = parent;
        }
        public static IList<ILauncherElement> LoadElements(ILog logger = null) {
            var list = new List<ILauncherElement>();
            int menuNaturalOrder = 0;
            int naturalOrder = 0;
            try {
                ILauncherElement parentMenu = null;
                foreach (var line in LoadElementFile(MenuFile.Help, logger)) {
                    if (line.Equals(ElementTag.MenuTerminator, StringComparison.OrdinalIgnoreCase)) {
                        parentMenu = null;
                        continue;
                    }
                    var element = new HelpElement(parentMenu);
                    // No logger is passed here, so single lines that fail are dropped without
                    // being logged. Only errors for the whole file are logged.
                    element.Parse(line);
                    if (element.ElementType == ElementType.Exception) {
                        continue;
                    }
                    // Menus and entries use separate counters, so each numbering starts at 0.
                    element.NaturalOrder = element.ElementType == ElementType.Menu ? menuNaturalOrder++ : naturalOrder++;
                    if (element.ElementType == ElementType.Menu) {
                        element.Parent = null;
                    }
                    if (element.Parent == null) {
                        list.Add(element);
                    }
                    if (element.ElementType == ElementType.Menu) {
                        parentMenu = element;
                    }
                }
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in LoadElements({0})", MenuFile.Help), ex);
                }
                list.Clear();
            }
            return list;
        }
    }
}
