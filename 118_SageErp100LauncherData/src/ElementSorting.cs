/*
 * Orders lists of launcher elements in one of two ways. Sort works in place, by load order or by
 * case-insensitive description. AlphaSort and NaturalSort return new sorted lists.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Sage.Erp100.Launcher.Data.Interfaces;
using Sage.Erp100.Launcher.Data;
namespace Sage.Erp100.Launcher.Data {
    public static class ElementSorting {
        public static void Sort(this List<ILauncherElement> list, ElementSortOrder order) {
            if (list == null) {
                return;
            }
            if (ElementSortOrder.Natural == order) {
                // NaturalOrder values come from counters that start at 0 while loading. Their
                // difference gives the sign that List.Sort expects.
                list.Sort((x, y) => x.NaturalOrder - y.NaturalOrder);
                return;
            }
            list.Sort((x, y) => String.Compare(x.Description, y.Description, StringComparison.OrdinalIgnoreCase));
        }
        public static IList<ILauncherElement> AlphaSort(IList<ILauncherElement> list) {
            // Unlike Sort, this uses the default culture-sensitive string comparer. It returns a
            // new list and leaves the input unchanged.
            return (from e in list orderby e.Description select e).ToList();
        }
        public static IList<ILauncherElement> NaturalSort(IList<ILauncherElement> list) {
            return (from e in list orderby e.NaturalOrder select e).ToList();
        }
    }
}
