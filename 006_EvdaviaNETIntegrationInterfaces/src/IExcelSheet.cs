/*
 * One sheet of tabular data, stored as rows of string cells, where the first row may hold the
 * headings.
 */
using System.Collections.Generic;

namespace Evdavia.NET.Integration.Interfaces
{
    public interface IExcelSheet
    {
        bool FirstRowHeadings { get; set; }
        string Name { get; set; }
        List<List<string>> Rows { get; set; }
    }
}
