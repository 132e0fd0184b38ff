/*
 * Turns lines of the button menu file into launcher elements, and loads the whole file into a
 * list. A line must have exactly five ';' fields, of which fields 1 to 4 are read as image,
 * caption, kind and target. Link targets that do not start with "http" are resolved as paths to
 * shell item id lists. Every other line becomes a Task or Link keyed by its target. Lines that
 * fail to parse are dropped from the loaded list.
 */
using log4net;
using System;
using System.Collections.Generic;
using System.Linq;
using Sage.Erp100.Common;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data.Elements {
    public sealed class ButtonElement : BaseElement {
        protected override void LoadValues(string[] values) {
            if (values == null || values.Length != 5) {
                throw new ArgumentOutOfRangeException("values");
            }
            // A "link" whose target is not a web address is treated as a path. A resolvable path
            // gives an IdList element whose Id is the MD5-based Guid of the id list; an
            // unresolvable one marks the line as an exception.
            if (values[3].Equals(ElementTag.Link, StringComparison.OrdinalIgnoreCase) && !values[4].StartsWith("http", StringComparison.OrdinalIgnoreCase)) {
                Description = values[2];
                var pidl = PidlObject.GetPidl(PathingUtils.ResolvePath(values[4]));
                if (pidl == null) {
                    ElementType = ElementType.Exception;
                    return;
                }
                ElementType = ElementType.IdList;
                TaskCommand = pidl;
                Id = StringToGuid(TaskCommand).ToString("N");
                ImageId = Id;
                Enabled = true;
                // A non-blank image field overrides the default image key, which is the element's
                // own Id.
                if (!String.IsNullOrWhiteSpace(values[1])) {
                    ImageId = values[1];
                }
                return;
            }
            // Every kind other than "task", in any letter case, becomes Link.
            ElementType = values[3].Equals(ElementTag.Task, StringComparison.OrdinalIgnoreCase) ? ElementType.Task : ElementType.Link;
            ImageId = values[1];
            Description = values[2];
            // A target of "00125" gives Id and TaskCommand "125".
            Id = TaskCommand = values[4].TrimStart(ElementTag.FillerChars);
            Enabled = true;
        }
        public ButtonElement(string value, ILog logger = null) {
            Parse(value, logger);
        }
        public static IList<ILauncherElement> LoadElements(ILog logger = null) {
            var list = new List<ILauncherElement>();
            int naturalOrder = 0;
            try {
                // NaturalOrder follows line order and is assigned before bad lines are removed.
                // The numbers may therefore have gaps, but their relative order still matches the
                // file.
                list.AddRange(LoadElementFile(MenuFile.Button, logger).Select(line => new ButtonElement(line, logger) { NaturalOrder = naturalOrder++ }));
                list.RemoveAll(element => element.ElementType == ElementType.Exception);
            } catch (Exception ex) {
                if (logger != null) {
                    logger.Error(String.Format("Exception in LoadElements({0})", MenuFile.Button), ex);
                }
                list.Clear();
            }
            return list;
        }
    }
}
