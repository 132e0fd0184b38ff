/*
 * Builds a module, menu and task tree from the module menu file, one element per line.
 * LoadElements creates each element with the parent it should hang under. Parse picks module, menu
 * or task handling from the line's prefix, and menu and task handling add the element to that
 * parent's Children list themselves. Only modules are returned at the top level. A line that fails
 * to parse marks its element as ElementType.Exception instead of throwing.
 */
using log4net;
using System;
using System.Collections.Generic;
using System.Linq;
using Sage.Erp100.Launcher.Data.Interfaces;

namespace Sage.Erp100.Launcher.Data.Elements
{
    public sealed class ModuleElement : BaseElement
    {
        /// <summary>
        /// The text after the prefix must split into exactly two parts, description and id; the id
        /// also serves as the task command. Parent is cleared because a module is a root.
        /// </summary>
        private void ParseModule(String value)
        {
            var values = value.Split(ElementTag.CommentChars);
            if (values.Length != 2)
            {
                throw new ArgumentOutOfRangeException("value");
            }
            Parent = null;
            ElementType = ElementType.Module;
            Children = new List<ILauncherElement>();
            ImageId = "module";
            Description = values[0];
            Id = TaskCommand = values[1];
        }

        /// <summary>
        /// If the given parent is a menu, the element moves up to that menu's parent, so menus sit
        /// directly under a module. The Id is the parent id plus the child count after adding
        /// itself, in three digits. For example, a third child of "AR" gets "AR003", with
        /// NaturalOrder 2.
        /// </summary>
        private void ParseMenu(String value)
        {
            if (String.IsNullOrEmpty(value))
            {
                throw new ArgumentNullException("value");
            }
            if (Parent == null)
            {
                throw new ApplicationException("Menu item has no parent module.");
            }
            if (Parent.ElementType == ElementType.Menu)
            {
                Parent = Parent.Parent;
            }
            NaturalOrder = Parent.Children.Count;
            Parent.Children.Add(this);
            ElementType = ElementType.Menu;
            Children = new List<ILauncherElement>();
            ImageId = "folder";
            Description = value;
            Id = TaskCommand = String.Format("{0}{1}", Parent.Id, Parent.Children.Count.ToString("000"));
        }

        /// <summary>
        /// Needs three parts: description, command and image id. The Id joins parent id and
        /// command, so "AR001" with "X1" gives "AR001X1". A description ending in ElementTag.View
        /// gets image "x". The element is added to the parent only after every check passes.
        /// </summary>
        private void ParseTask(String value)
        {
            if (String.IsNullOrEmpty(value))
            {
                throw new ArgumentNullException("value");
            }
            if (Parent == null)
            {
                throw new ApplicationException("Task item has no parent menu.");
            }
            NaturalOrder = Parent.Children.Count;
            var values = value.Split(ElementTag.CommentChars);
            if (values.Length != 3)
            {
                throw new ArgumentOutOfRangeException("value");
            }
            ElementType = ElementType.Task;
            Description = values[0];
            Id = String.Format("{0}{1}", Parent.Id, values[1]);
            TaskCommand = values[1];
            ImageId = values[0].EndsWith(ElementTag.View, StringComparison.OrdinalIgnoreCase) ? "x" : values[2];
            Parent.Children.Add(this);
        }

        /// <summary>
        /// Lines come in through the Parse override, so the field-array path is rejected here.
        /// </summary>
        protected override void LoadValues(string[] values)
        {
            throw new NotSupportedException();
        }

        public ModuleElement(String value, ILog logger = null)
        {
            if (String.IsNullOrEmpty(value))
            {
                throw new ArgumentNullException("value");
            }
            Parse(value, logger);
        }

        /// <summary>
        /// Creates an unparsed element bound to its future parent; Parse must follow.
        /// </summary>
        public ModuleElement(ILauncherElement parent)
        {
            Parent = parent;
        }

        /// <summary>
        /// Strips prefixes by fixed length, 7 characters for module lines and 5 for menu lines, so
        /// it relies on the tags having those lengths. Any other line is treated as a task.
        /// </summary>
        public override void Parse(string value, log4net.ILog logger = null)
        {
            try
            {
                if (String.IsNullOrEmpty(value))
                {
                    throw new ArgumentNullException("value");
                }
                Enabled = true;
                if (value.StartsWith(ElementTag.Module, StringComparison.OrdinalIgnoreCase))
                {
                    ParseModule(value.Substring(7));
                }
                else if (value.StartsWith(ElementTag.Menu, StringComparison.OrdinalIgnoreCase))
                {
                    ParseMenu(value.Substring(5));
                }
                else
                {
                    ParseTask(value);
                }
            }
            catch (Exception ex)
            {
                if (logger != null)
                {
                    logger.Error(String.Format("Exception in ModuleElement.Parse({0})", value), ex);
                }
                ElementType = ElementType.Exception;
            }
        }

        public static bool IsElementVisible(ILauncherElement element)
        {
            if (element.HasChildren)
            {
                return element.Children.Any(child => child.Visible);
            }
            return element.Visible;
        }

        public static IList<ILauncherElement> LoadElements(ILog logger = null)
        {
            var elements = new List<ILauncherElement>();
            try
            {
                ILauncherElement parent = null;
                ILauncherElement module = null;
                // The first line always becomes the parent. If it is a task it fails for lack of a
                // parent, and the task lines after it then fail too, because that element has no
                // Children list.
                foreach (var value in BaseElement.LoadElementFile(MenuFile.Module, logger))
                {
                    var isModuleLine = value.StartsWith(ElementTag.Module, StringComparison.OrdinalIgnoreCase);
                    var isMenuLine = value.StartsWith(ElementTag.Menu, StringComparison.OrdinalIgnoreCase);
                    // A menu line hangs under the last module line, not under a menu that failed
                    // before it.
                    var element = new ModuleElement(isMenuLine ? module : parent);
                    element.Parse(value);
                    if (isModuleLine)
                    {
                        module = element;
                    }
                    // A failed task line leaves the current parent in place; a failed module or
                    // menu line becomes the parent, so only the lines under it are dropped.
                    if (parent == null || isModuleLine || isMenuLine)
                    {
                        parent = element;
                        // Only modules that parsed successfully join the result, numbered 0, 1, 2
                        // without gaps; menus and tasks reach the tree through Children.
                        if (element.ElementType == ElementType.Module)
                        {
                            element.NaturalOrder = elements.Count;
                            elements.Add(element);
                        }
                    }
                }
                elements.RemoveAll(element => element.ElementType == ElementType.Exception);
            }
            catch (Exception ex)
            {
                if (logger != null)
                {
                    logger.Error(String.Format("Exception in LoadElements({0})", MenuFile.Module), ex);
                }
                elements.Clear();
            }
            return elements;
        }

        /// <summary>
        /// A module or menu with no children is hidden, and one with children is visible when any
        /// child is. A set on an element with children is ignored, because its value comes from
        /// those children.
        /// </summary>
        public override bool Visible
        {
            get
            {
                if (HasChildren)
                {
                    return IsElementVisible(this);
                }
                if ((ElementType == ElementType.Module) || (ElementType == ElementType.Menu))
                {
                    return false;
                }
                return base.Visible;
            }
            set
            {
                if (!HasChildren)
                {
                    base.Visible = value;
                }
            }
        }
    }
}
