/*
 * Searches a tree of launcher elements for the first one that satisfies a predicate.
 */
using System;
using System.Collections.Generic;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data {
    public static class FindExtensions {
        /// <summary>
        /// Pre-order, depth-first: each element is tested before its children, and its whole
        /// subtree is searched before its next sibling. Returns null when nothing matches.
        /// </summary>
        public static ILauncherElement FindElement(this IList<ILauncherElement> list, Predicate<ILauncherElement> match) {
            foreach (var element in list) {
                if (match(element)) {
                    return element;
                }
                if (!element.HasChildren) {
                    continue;
                }
                var elementChild = element.Children.FindElement(match);
                if (elementChild != null) {
                    return elementChild;
                }
            }
            return null;
        }
    }
}
