// Stands in for the report engine's shared types: export options and destinations, paper
// orientation, duplex, page margins and how a report file is opened.
using System;

namespace CrystalDecisions.Shared
{
    public enum ExportFormatType
    {
        NoFormat = 0, CrystalReport = 1, Excel = 4, ExcelRecord = 8, Text = 9, CharacterSeparatedValues = 10, TabSeperatedText = 11
    }

    public enum ExportDestinationType { NoDestination = 0, DiskFile = 1 }

    public enum PaperOrientation { DefaultPaperOrientation = 0, Portrait = 1, Landscape = 2 }

    public enum PrinterDuplex { Default = 0, Simplex = 1, Vertical = 2, Horizontal = 3 }

    public enum OpenReportMethod { OpenReportByDefault = 0, OpenReportByTempCopy = 1 }

    [Serializable]
    public struct PageMargins
    {
        public int leftMargin;
        public int topMargin;
        public int rightMargin;
        public int bottomMargin;
    }

    public class DiskFileDestinationOptions
    {
        public string DiskFileName { get; set; }
    }

    public class ExportOptions
    {
        public ExportFormatType ExportFormatType { get; set; }
        public ExportDestinationType ExportDestinationType { get; set; }
        public object ExportDestinationOptions { get; set; }
        public object ExportFormatOptions { get; set; }
    }
}
