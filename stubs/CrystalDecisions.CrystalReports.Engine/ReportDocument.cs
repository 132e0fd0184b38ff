// Stands in for the report engine's report document. A report file is a compound file: the
// stream "Contents" holds the design (tables, formulas, groups, sorts, areas, sections and
// objects, summary and print options) in .NET's binary form, and the stream
// "\u0005SummaryInformation" repeats the title, subject, author, keywords and comments as UTF-16
// text, each ended by a null, for readers that look only at the summary.
using System;
using System.Drawing.Printing;
using System.IO;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using CrystalDecisions.ReportAppServer.ClientDoc;
using CrystalDecisions.ReportAppServer.Controllers;
using CrystalDecisions.ReportAppServer.ReportDefModel;
using CrystalDecisions.Shared;
using OpenMcdf;

namespace CrystalDecisions.CrystalReports.Engine
{
    [Serializable]
    public class SummaryInfo
    {
        public string ReportTitle { get; set; } = "";
        public string ReportSubject { get; set; } = "";
        public string ReportAuthor { get; set; } = "";
        public string KeywordsInReport { get; set; } = "";
        public string ReportComments { get; set; } = "";
    }

    [Serializable]
    public class PrintOptions
    {
        private int _customPaperSource = -1;
        public string PrinterName { get; set; } = "";
        public PaperOrientation PaperOrientation { get; set; }
        public int PaperSize { get; set; }
        public int PaperSource { get; set; }
        public PrinterDuplex PrinterDuplex { get; set; }
        public PageMargins PageMargins { get; private set; }

        /// <summary>A paper source of the printer's own (by its raw kind), or null.</summary>
        public System.Drawing.Printing.PaperSource CustomPaperSource
        {
            get { return _customPaperSource < 0 ? null : new System.Drawing.Printing.PaperSource { RawKind = _customPaperSource }; }
            set { _customPaperSource = value == null ? -1 : value.RawKind; }
        }

        public void ApplyPageMargins(PageMargins margins) { PageMargins = margins; }

        public void CopyFrom(PrinterSettings printer, PageSettings page)
        {
            PrinterName = printer.PrinterName;
            PaperOrientation = page.Landscape ? PaperOrientation.Landscape : PaperOrientation.Portrait;
            PaperSize = page.PaperSize.RawKind;
            PrinterDuplex = (PrinterDuplex)(int)printer.Duplex;
        }

        public void CopyTo(PrinterSettings printer, PageSettings page)
        {
            if (!string.IsNullOrEmpty(PrinterName)) printer.PrinterName = PrinterName;
            if (PaperOrientation != PaperOrientation.DefaultPaperOrientation) page.Landscape = PaperOrientation == PaperOrientation.Landscape;
            if (PrinterDuplex != PrinterDuplex.Default) printer.Duplex = (Duplex)(int)PrinterDuplex;
        }
    }

    /// <summary>The selections of the report's data and its groups.</summary>
    public class DataDefinition
    {
        private readonly ReportAppServer.DataDefModel.DataDefinition _definition;
        internal DataDefinition(ReportAppServer.DataDefModel.DataDefinition definition) { _definition = definition; }
        public ReportAppServer.DataDefModel.Groups Groups { get { return _definition.Groups; } }
        public string RecordSelectionFormula { get { return _definition.RecordSelectionFormula; } set { _definition.RecordSelectionFormula = value; } }
        public string GroupSelectionFormula { get { return _definition.GroupSelectionFormula; } set { _definition.GroupSelectionFormula = value; } }
        public string SavedDataSelectionFormula { get { return _definition.SavedDataSelectionFormula; } set { _definition.SavedDataSelectionFormula = value; } }
    }

    public class ReportRequestStatus
    {
        public int NumberOfPages { get; internal set; }
    }

    [Serializable]
    internal class DesignFile
    {
        public ReportDesign Design = new ReportDesign();
        public SummaryInfo SummaryInfo = new SummaryInfo();
        public PrintOptions PrintOptions = new PrintOptions();
    }

    public class ReportDocument : IDisposable
    {
        private const string ContentsStream = "Contents";
        private const string SummaryStream = "\u0005SummaryInformation";
        private const int LinesPerPage = 60;

        private DesignFile _file = new DesignFile();
        private readonly ISCDReportClientDocument _document;

        public ReportDocument()
        {
            _document = new ISCDReportClientDocument(_file.Design);
        }

        public ISCDReportClientDocument ReportClientDocument { get { return _document; } }
        public SummaryInfo SummaryInfo { get { return _file.SummaryInfo; } }
        public PrintOptions PrintOptions { get { return _file.PrintOptions; } }
        public DataDefinition DataDefinition { get { return new DataDefinition(_file.Design.DataDefinition); } }

        public ReportRequestStatus ReportRequestStatus
        {
            get { return new ReportRequestStatus { NumberOfPages = Math.Max(1, (ReportRenderer.Lines(_file.Design, 12).Count + LinesPerPage - 1) / LinesPerPage) }; }
        }

        public void Load(string filename) { Load(filename, OpenReportMethod.OpenReportByDefault); }

        /// <summary>Opens a report file; the file is read whole, so it is never held open (as with a temporary copy).</summary>
        public void Load(string filename, OpenReportMethod method)
        {
            if (!File.Exists(filename)) throw new FileNotFoundException("Load report failed: the file does not exist.", filename);
            DesignFile file;
            using (var stream = new MemoryStream(File.ReadAllBytes(filename)))
            using (RootStorage root = RootStorage.Open(stream, StorageModeFlags.None))
            using (CfbStream contents = root.OpenStream(ContentsStream))
                file = (DesignFile)new BinaryFormatter().Deserialize(contents);
            if (string.IsNullOrEmpty(file.Design.Name)) file.Design.Name = Path.GetFileNameWithoutExtension(filename);
            Open(file);
        }

        private void Open(DesignFile file)
        {
            _file = file;
            _document.Design = file.Design;
        }

        public void SaveAs(string filename)
        {
            byte[] design;
            using (var buffer = new MemoryStream())
            {
                new BinaryFormatter().Serialize(buffer, _file);
                design = buffer.ToArray();
            }
            SummaryInfo s = _file.SummaryInfo;
            byte[] summary = Encoding.Unicode.GetBytes(string.Join("\0", s.ReportTitle, s.ReportSubject, s.ReportAuthor, s.KeywordsInReport, s.ReportComments) + "\0");
            string temp = filename + ".tmp";
            using (RootStorage root = RootStorage.Create(temp, OpenMcdf.Version.V3, StorageModeFlags.None))
            {
                using (CfbStream contents = root.CreateStream(ContentsStream)) contents.Write(design, 0, design.Length);
                using (CfbStream stream = root.CreateStream(SummaryStream)) stream.Write(summary, 0, summary.Length);
            }
            if (File.Exists(filename)) File.Delete(filename);
            File.Move(temp, filename);
        }

        public void Close() { Open(new DesignFile()); }

        public void PrintToPrinter(PrinterSettings printer, PageSettings page, bool reformatReportPageSettings)
        {
            ReportPrinter.Print(_file.Design, printer, page);
        }

        /// <summary>Writes the report to a disk file: separated values, text, a data-only workbook, or the report file itself.</summary>
        public void Export(ExportOptions options)
        {
            var disk = options.ExportDestinationOptions as DiskFileDestinationOptions;
            if (options.ExportDestinationType != ExportDestinationType.DiskFile || disk == null || string.IsNullOrEmpty(disk.DiskFileName))
                throw new ArgumentException("Export needs a disk file destination.");
            CrReportExportFormatEnum format;
            switch (options.ExportFormatType)
            {
                case ExportFormatType.CrystalReport: SaveAs(disk.DiskFileName); return;
                case ExportFormatType.CharacterSeparatedValues: format = CrReportExportFormatEnum.crReportExportFormatCharacterSeparatedValues; break;
                case ExportFormatType.TabSeperatedText: format = CrReportExportFormatEnum.crReportExportFormatTabSeparatedText; break;
                case ExportFormatType.Text: format = CrReportExportFormatEnum.crReportExportFormatText; break;
                case ExportFormatType.Excel:
                case ExportFormatType.ExcelRecord: format = CrReportExportFormatEnum.crReportExportFormatRecordToMSExcel; break;
                default: throw new NotSupportedException("Export format " + options.ExportFormatType + " is not supported.");
            }
            File.WriteAllBytes(disk.DiskFileName, _document.PrintOutputController.Export(format, options.ExportFormatOptions));
        }

        public void Dispose() { }
    }
}
