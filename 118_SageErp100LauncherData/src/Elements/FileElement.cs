/*
 * Turns the file menu definition into top-level menus holding entries. LoadElements reads lines in
 * order and tracks the open menu in parentMenu. A "menu=" line opens a menu, later lines become
 * its children until a "menu=*" line, and lines outside any menu become top-level entries. Entries
 * attach themselves to their menu during parsing. An entry that then fails is removed again by
 * LoadElements. An entry is a Task when its target is a non-negative number, and otherwise an
 * IdList item built from a resolved path.
 */
using log4net;
using System;
using System.Collections.Generic;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data.Elements {
    public sealed class FileElement : BaseElement {
        /// <summary>
        /// A menu's caption is the text after "menu=". Menus have no id or command and use the
        /// "folder" image.
        /// </summary>
        private void ParseMenu(string value) {
            if (String.IsNullOrEmpty(value)) {
                throw new ArgumentNullException("value");
            }
            ElementType = ElementType.Menu;
            Children = new List<ILauncherElement>();
            ImageId = "folder";
            Description = value;
            Id = TaskCommand = String.Empty;
        }
        private void ParseTask(string value) {
            if (String.IsNullOrEmpty(value)) {
                throw new ArgumentNullException("value");
            }
            // Accepts two or three ';' fields: a caption, then a number or a path. A third field
            // is allowed but not read.
            var fields = value.Split(ElementTag.CommentChars);
            if (fields.Length > 3 || fields.Length < 2) {
                throw new ArgumentOutOfRangeException("value");
            }
            int linkValue;
            // A non-negative integer marks a task id. Anything else, including a negative number,
            // is treated as a path.
            if (!Int32.TryParse(fields[1], out linkValue)) {
                linkValue = -1;
            }
            // Attaching comes before the id list lookup, so an unresolvable path leaves this
            // element in the menu until LoadElements removes it.
            if (Parent != null) {
                Parent.Children.Add(this);
            }
            // '&' characters are stripped from captions, so "&Open" shows as "Open".
            Description = fields[0].Replace("&", String.Empty);
            if (linkValue >= 0) {
                ElementType = ElementType.Task;
                // "Post Invoices;0042" gives a Task with Id and TaskCommand "42".
                Id = TaskCommand = fields[1].TrimStart(ElementTag.FillerChars);
                return;
            }
            var pidl = PidlObject.GetPidl(PathingUtils.ResolvePath(fields[1]));
            if (pidl == null) {
                ElementType = ElementType.Exception;
                return;
            }
            ElementType = ElementType.IdList;
            // The id list string serves as both command and image key. Id is its MD5-based Guid
            // written as 32 hex digits without dashes.
            TaskCommand = ImageId = pidl;
            Id = StringToGuid(TaskCommand).ToString("N");
        }
        protected override void LoadValues(string[] values) {
            throw new NotSupportedException();
        }
        public FileElement(string value, ILog logger = null) {
            Parse(value, logger);
        }
        /// <summary>
        /// LoadElements uses this constructor. Setting Parent before Parse lets an entry attach
        /// itself to the open menu.
        /// </summary>
        public FileElement(ILauncherElement parent) {
            Parent = parent;
        }
        public override void Parse(string value, ILog logger = null) {
            try {
                if (String.IsNullOrEmpty(value)) {
                    throw new ArgumentNullException("value");
                }
                Enabled = true;
                if (value.Equals(ElementTag.Space, StringComparison.OrdinalIgnoreCase)) {
                    ElementType = ElementType.Space;
                    // Spacers also attach to the open menu, so they keep their position among its
                    // items.
                    if (Parent != null) {
                        Parent.Children.Add(this);
                    }
                    return;
                }
                if (value.StartsWith(ElementTag.Menu, StringComparison.OrdinalIgnoreCase)) {
                    // Substring(5) drops the five characters of "menu=". A bare "menu=" leaves an
                    // empty caption, which ParseMenu rejects.
                    ParseMenu(value.Substring(5));
                    return;
                }
                ParseTask(value);
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in FileElement.Parse({0})", value), ex);
                }
                ElementType = ElementType.Exception;
            }
        }
        public static IList<ILauncherElement> LoadElements(ILog logger = null) {
            var list = new List<ILauncherElement>();
            int menuNaturalOrder = 0;
            int naturalOrder = 0;
            try {
                ILauncherElement parentMenu = null;
                foreach (var line in LoadElementFile(MenuFile.File, logger)) {
                    if (line.Equals(ElementTag.MenuTerminator, StringComparison.OrdinalIgnoreCase)) {
                        parentMenu = null;
                        continue;
                    }
                    var element = new FileElement(parentMenu);
                    element.Parse(line, logger);
                    if (element.ElementType == ElementType.Exception) {
                        if (parentMenu != null) {
                            parentMenu.Children.Remove(element);
                        }
                        continue;
                    }
                    // Menus and entries use separate counters, so the first menu and the first
                    // entry both get 0.
                    element.NaturalOrder = element.ElementType == ElementType.Menu ? menuNaturalOrder++ : naturalOrder++;
                    if (element.ElementType == ElementType.Menu) {
                        // ParseMenu did not attach the menu to the open menu, and clearing Parent
                        // here keeps every menu top-level.
                        element.Parent = null;
                    }
                    // Only parentless elements go into the result. Children are reached through
                    // their menu's Children list.
                    if (element.Parent == null) {
                        list.Add(element);
                    }
                    if (element.ElementType == ElementType.Menu) {
                        parentMenu = element;
                    }
                }
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in LoadElements({0})", MenuFile.File), ex);
                }
                list.Clear();
            }
            return list;
        }
    }
}
