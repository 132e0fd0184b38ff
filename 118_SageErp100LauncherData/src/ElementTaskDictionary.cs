/*
 * Builds an index from task command to every Link and Task element in a tree of launcher elements.
 * Create walks the top-level list, and RecurseList walks each nested Children list depth-first
 * with the same steps. As a side effect, Visible is reset to one default value on every element
 * visited, whatever its type.
 */
using System;
using System.Collections.Generic;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data {
    public static class ElementTaskDictionary {
        /// <summary>
        /// Throws when output is null but simply returns for a null list, so a missing Children
        /// list just ends that branch.
        /// </summary>
        private static void RecurseList(IEnumerable<ILauncherElement> list, IDictionary<string, List<ILauncherElement>> output, bool defaultVisibility) {
            if (output == null) {
                throw new ArgumentNullException("output");
            }
            if (list == null) {
                return;
            }
            foreach (var element in list) {
                element.Visible = defaultVisibility;
                if (element.HasChildren) {
                    // Children are indexed before their parent, so a child's entry precedes its
                    // parent's entry under the same command.
                    RecurseList(element.Children, output, defaultVisibility);
                }
                if (element.ElementType != ElementType.Link && element.ElementType != ElementType.Task) {
                    continue;
                }
                // Several elements can share one command, so each key holds a list. A Link or Task
                // with a null TaskCommand makes the Dictionary lookup throw.
                if (!output.ContainsKey(element.TaskCommand)) {
                    output[element.TaskCommand] = new List<ILauncherElement>();
                }
                output[element.TaskCommand].Add(element);
            }
        }
        public static Dictionary<string, List<ILauncherElement>> Create(Dictionary<string, List<ILauncherElement>> initializer, List<ILauncherElement> list, bool defaultVisibility) {
            if (list == null) {
                throw new ArgumentNullException("list");
            }
            // A supplied initializer is filled in place and returned. Entries already present are
            // kept, and new elements are appended to their lists.
            var output = initializer ?? new Dictionary<string, List<ILauncherElement>>();
            foreach (var element in list) {
                element.Visible = defaultVisibility;
                if (element.HasChildren) {
                    RecurseList(element.Children, output, defaultVisibility);
                }
                if (element.ElementType != ElementType.Link && element.ElementType != ElementType.Task) {
                    continue;
                }
                if (!output.ContainsKey(element.TaskCommand)) {
                    output[element.TaskCommand] = new List<ILauncherElement>();
                }
                output[element.TaskCommand].Add(element);
            }
            return output;
        }
    }
}
