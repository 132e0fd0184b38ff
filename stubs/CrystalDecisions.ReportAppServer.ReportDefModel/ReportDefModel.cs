// Stands in for the report engine's report definition model: areas, sections, field, text and
// line objects with their fonts and formats, and the export format options.
using System;
using System.Collections.Generic;
using CrystalDecisions.ReportAppServer.CommonObjectModel;
using CrystalDecisions.ReportAppServer.DataDefModel;

namespace CrystalDecisions.ReportAppServer.ReportDefModel
{
    public enum CrAreaSectionKindEnum
    {
        crAreaSectionKindWholeReport = 0, crAreaSectionKindReportHeader = 1, crAreaSectionKindPageHeader = 2, crAreaSectionKindGroupHeader = 3,
        crAreaSectionKindDetail = 4, crAreaSectionKindGroupFooter = 5, crAreaSectionKindPageFooter = 7,
        crAreaSectionKindReportFooter = 8
    }

    public enum CrReportObjectKindEnum
    {
        crReportObjectKindField = 1, crReportObjectKindText = 2, crReportObjectKindLine = 3, crReportObjectKindFieldHeading = 13
    }

    public enum CrReportKindEnum { crReportKindReport = 0, crReportKindSubreport = 1 }
    public enum CrLineStyleEnum { crLineStyleNoLine = 0, crLineStyleSingle = 1, crLineStyleDouble = 2, crLineStyleDash = 3, crLineStyleDot = 4 }
    public enum CrAlignmentEnum { crAlignmentDefault = 0, crAlignmentLeft = 1, crAlignmentHorizontalCenter = 2, crAlignmentRight = 3 }
    public enum CrParagraphElementKindEnum { crParagraphElementKindText = 0, crParagraphElementKindField = 1 }
    public enum CrRoundingTypeEnum { crRoundingTypeNoRounding = 0 }
    public enum CrNegativeTypeEnum { crNegativeTypeNotNegative = 0, crNegativeTypeLeadingMinus = 1 }
    public enum CrDateSystemDefaultTypeEnum { crDateSystemDefaultTypeNotUsingSystemDefaults = 0 }
    public enum CrDateOrderEnum { crDateOrderYearMonthDay = 0, crDateOrderDayMonthYear = 1, crDateOrderMonthDayYear = 2 }
    public enum CrMonthFormatEnum { crMonthFormatNumericMonth = 0 }
    public enum CrDayFormatEnum { crDayFormatNumericDay = 0 }
    public enum CrYearFormatEnum { crYearFormatShortYear = 0, crYearFormatLongYear = 1 }
    public enum CrDayOfWeekTypeEnum { crDayOfWeekTypeNoDayOfWeek = 0 }
    public enum CrDayOfWeekPositionEnum { crDayOfWeekPositionLeading = 0 }
    public enum CrDateCalendarTypeEnum { crDateCalendarTypeGregorian = 1 }
    public enum CrDateTimeOrderEnum { crDateTimeOrderDateThenTime = 0, crDateTimeOrderDateOnly = 2 }
    public enum CrCSVExportModeEnum { crCSVExportModeStandard = 0, crCSVExportModeLegacy = 1 }
    public enum CrCSVExportSectionsOptionEnum { crCSVExportSectionsOptionExport = 0, crCSVExportSectionsOptionDoNotExport = 1, crCSVExportSectionsOptionExportIsolated = 2 }
    public enum CrExportPageAreaKindEnum { crExportPageAreaKindNone = 0, crExportPageAreaKindOncePerReport = 1, crExportPageAreaKindOnEachPage = 2 }

    [Serializable]
    public class Font
    {
        public string Name { get; set; }
        public decimal Size { get; set; }
        public bool Bold { get; set; }
        public bool Italic { get; set; }
    }

    [Serializable]
    public class ISCRFontColor
    {
        public Font Font { get; set; } = new Font();
        public int Color { get; set; }
    }

    [Serializable]
    public class FontColor : ISCRFontColor
    {
        public FontColor Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class FontColorClass : FontColor { }

    [Serializable]
    public class ObjectFormat
    {
        public CrAlignmentEnum HorizontalAlignment { get; set; }
        public bool EnableCanGrow { get; set; }
        public bool EnableSuppress { get; set; }
        public ObjectFormat Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class ObjectFormatClass : ObjectFormat { }

    [Serializable]
    public class Border
    {
        public CrLineStyleEnum TopLineStyle { get; set; }
        public CrLineStyleEnum BottomLineStyle { get; set; }
    }

    [Serializable]
    public class ISCRNumericFieldFormat
    {
        public int NDecimalPlaces { get; set; } = 2;
        public CrRoundingTypeEnum RoundingFormat { get; set; }
        public string DecimalSymbol { get; set; } = ".";
        public CrNegativeTypeEnum NegativeFormat { get; set; } = CrNegativeTypeEnum.crNegativeTypeLeadingMinus;
        public string ThousandSymbol { get; set; } = ",";
        public bool ThousandsSeparator { get; set; }
    }

    [Serializable]
    public class ISCRDateFieldFormat
    {
        public CrDateSystemDefaultTypeEnum SystemDefaultType { get; set; }
        public CrDateOrderEnum DateOrder { get; set; }
        public CrMonthFormatEnum MonthFormat { get; set; }
        public CrDayFormatEnum DayFormat { get; set; }
        public CrYearFormatEnum YearFormat { get; set; } = CrYearFormatEnum.crYearFormatLongYear;
        public CrDayOfWeekTypeEnum DayOfWeekType { get; set; }
        public CrDayOfWeekPositionEnum DayOfWeekPosition { get; set; }
        public string DayOfWeekSeparator { get; set; } = "";
        public string DatePrefixSeparator { get; set; } = "";
        public string DateFirstSeparator { get; set; } = "-";
        public string DateSecondSeparator { get; set; } = "-";
        public string DateSuffixSeparator { get; set; } = "";
        public CrDateCalendarTypeEnum CalendarType { get; set; } = CrDateCalendarTypeEnum.crDateCalendarTypeGregorian;
    }

    [Serializable]
    public class DateTimeFieldFormat
    {
        public CrDateTimeOrderEnum DateTimeOrder { get; set; }
    }

    [Serializable]
    public class ISCRFieldFormat
    {
        public ISCRNumericFieldFormat NumericFormat { get; set; } = new ISCRNumericFieldFormat();
        public ISCRDateFieldFormat DateFormat { get; set; } = new ISCRDateFieldFormat();
        public DateTimeFieldFormat DateTimeFormat { get; set; } = new DateTimeFieldFormat();
    }

    [Serializable]
    public class FieldFormat : ISCRFieldFormat { }

    [Serializable]
    public class FieldFormatClass : FieldFormat { }

    [Serializable]
    public class ISCRReportObject
    {
        public string Name { get; set; }
        public virtual CrReportObjectKindEnum Kind { get { return CrReportObjectKindEnum.crReportObjectKindField; } }
        public int Left { get; set; }
        public int Top { get; set; }
        public int Width { get; set; } = 1440;
        public int Height { get; set; } = 240;
        public string SectionName { get; set; }
        public ObjectFormat Format { get; set; } = new ObjectFormatClass();
        public Border Border { get; set; } = new Border();
        public ISCRReportObject Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class ISCRFieldObject : ISCRReportObject
    {
        public string DataSourceName { get; set; }
        public CrFieldValueTypeEnum FieldValueType { get; set; }
        public FontColor FontColor { get; set; }
        public FieldFormat FieldFormat { get; set; }
    }

    [Serializable]
    public class FieldObject : ISCRFieldObject { }

    [Serializable]
    public class FieldObjectClass : FieldObject { }

    [Serializable]
    public class ISCRFormulaFieldObject : FieldObject { }

    [Serializable]
    public class FieldHeadingObject : ISCRReportObject
    {
        public override CrReportObjectKindEnum Kind { get { return CrReportObjectKindEnum.crReportObjectKindFieldHeading; } }
    }

    [Serializable]
    public class ISCRParagraphElement
    {
        public CrParagraphElementKindEnum Kind { get; set; }
        public FontColor FontColor { get; set; }
    }

    [Serializable]
    public class ISCRParagraphTextElement : ISCRParagraphElement
    {
        public string Text { get; set; }
    }

    [Serializable]
    public class ParagraphTextElementClass : ISCRParagraphTextElement { }

    [Serializable]
    public class ParagraphElements : List<ISCRParagraphElement> { }

    [Serializable]
    public class ParagraphElementsClass : ParagraphElements { }

    [Serializable]
    public class Paragraph
    {
        public ParagraphElements ParagraphElements { get; set; } = new ParagraphElementsClass();
        public FontColor FontColor { get; set; }
    }

    [Serializable]
    public class ParagraphClass : Paragraph { }

    [Serializable]
    public class Paragraphs : List<Paragraph> { }

    [Serializable]
    public class ParagraphsClass : Paragraphs { }

    [Serializable]
    public class ISCRTextObject : ISCRReportObject
    {
        public override CrReportObjectKindEnum Kind { get { return CrReportObjectKindEnum.crReportObjectKindText; } }
        public Paragraphs Paragraphs { get; set; } = new ParagraphsClass();
        public FontColor FontColor { get; set; }

        /// <summary>The object's text: its paragraphs' text elements, one line each.</summary>
        public string Text
        {
            get
            {
                var lines = new List<string>();
                foreach (Paragraph p in Paragraphs)
                {
                    string line = "";
                    foreach (ISCRParagraphElement e in p.ParagraphElements)
                        if (e is ISCRParagraphTextElement t) line += t.Text;
                    lines.Add(line);
                }
                return string.Join(" ", lines);
            }
        }
    }

    [Serializable]
    public class TextObject : ISCRTextObject { }

    [Serializable]
    public class TextObjectClass : TextObject { }

    [Serializable]
    public class ISCRLineObject : ISCRReportObject
    {
        public override CrReportObjectKindEnum Kind { get { return CrReportObjectKindEnum.crReportObjectKindLine; } }
        public int Right { get; set; }
        public int Bottom { get; set; }
        public CrLineStyleEnum LineStyle { get; set; }
        public string EndSectionName { get; set; }
    }

    [Serializable]
    public class LineObject : ISCRLineObject { }

    [Serializable]
    public class LineObjectClass : LineObject { }

    [Serializable]
    public class ReportObjects : List<ISCRReportObject> { }

    [Serializable]
    public class SectionFormat
    {
        public bool EnablePrintAtBottomOfPage { get; set; }
        public bool EnableSuppress { get; set; }
        public bool EnableSuppressIfBlank { get; set; }
        public bool EnableNewPageAfter { get; set; }
        public bool EnableNewPageBefore { get; set; }
        public bool EnableKeepTogether { get; set; }
        public bool EnableResetPageNumberAfter { get; set; }
        public bool EnableUnderlaySection { get; set; }
    }

    [Serializable]
    public class Section
    {
        public string Name { get; set; }
        public CrAreaSectionKindEnum Kind { get; set; }
        public int Height { get; set; } = 240;
        public SectionFormat Format { get; set; } = new SectionFormat();
        public ReportObjects ReportObjects { get; set; } = new ReportObjects();
        public Section Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class SectionClass : Section { }

    [Serializable]
    public class Sections : List<Section>
    {
        public Section this[string name]
        {
            get { return Find(s => string.Equals(s.Name, name, StringComparison.OrdinalIgnoreCase)); }
        }
    }

    [Serializable]
    public class AreaFormat
    {
        public bool EnableNewPageAfter { get; set; }
        public bool EnableResetPageNumberAfter { get; set; }
        public bool EnableKeepTogether { get; set; }
        public bool EnableRepeatGroupHeader { get; set; }
    }

    [Serializable]
    public class ISCRArea
    {
        public string Name { get; set; }
        public CrAreaSectionKindEnum Kind { get; set; }
        public Sections Sections { get; set; } = new Sections();
        public AreaFormat Format { get; set; } = new AreaFormat();
        public ISCRArea Clone(bool deep) { return DesignCopy.Of(this); }
    }

    [Serializable]
    public class Area : ISCRArea { }

    [Serializable]
    public class Areas : List<ISCRArea> { }

    /// <summary>
    /// The layout: report, page and detail areas and one header and footer area per group,
    /// each with its sections. A new definition has one section in each fixed area, named as the
    /// designer names them (RHa, PHa, Da, PFa, RFa).
    /// </summary>
    [Serializable]
    public class ReportDefinition
    {
        public CrReportKindEnum ReportKind { get; set; }
        public ISCRArea ReportHeaderArea { get; set; } = NewArea("RH", CrAreaSectionKindEnum.crAreaSectionKindReportHeader);
        public ISCRArea PageHeaderArea { get; set; } = NewArea("PH", CrAreaSectionKindEnum.crAreaSectionKindPageHeader);
        public ISCRArea DetailArea { get; set; } = NewArea("D", CrAreaSectionKindEnum.crAreaSectionKindDetail);
        public ISCRArea PageFooterArea { get; set; } = NewArea("PF", CrAreaSectionKindEnum.crAreaSectionKindPageFooter);
        public ISCRArea ReportFooterArea { get; set; } = NewArea("RF", CrAreaSectionKindEnum.crAreaSectionKindReportFooter);
        public Areas GroupHeaderArea { get; set; } = new Areas();
        public Areas GroupFooterArea { get; set; } = new Areas();

        public static ISCRArea NewArea(string name, CrAreaSectionKindEnum kind)
        {
            var area = new Area { Name = name, Kind = kind };
            area.Sections.Add(new SectionClass { Name = name + "a", Kind = kind });
            return area;
        }

        public ISCRArea get_GroupHeaderArea(int index) { return GroupHeaderArea[index]; }

        public ISCRArea get_GroupFooterArea(int index) { return GroupFooterArea[index]; }

        /// <summary>All areas in print order.</summary>
        public IEnumerable<ISCRArea> AllAreas()
        {
            yield return ReportHeaderArea;
            yield return PageHeaderArea;
            foreach (ISCRArea a in GroupHeaderArea) yield return a;
            yield return DetailArea;
            for (int i = GroupFooterArea.Count - 1; i >= 0; i--) yield return GroupFooterArea[i];
            yield return PageFooterArea;
            yield return ReportFooterArea;
        }

        public Section FindSectionByName(string name)
        {
            foreach (ISCRArea area in AllAreas())
                foreach (Section section in area.Sections)
                    if (string.Equals(section.Name, name, StringComparison.OrdinalIgnoreCase)) return section;
            return null;
        }

        public ISCRReportObject FindObjectByName(string name)
        {
            foreach (ISCRArea area in AllAreas())
                foreach (Section section in area.Sections)
                    foreach (ISCRReportObject o in section.ReportObjects)
                        if (string.Equals(o.Name, name, StringComparison.OrdinalIgnoreCase)) return o;
            return null;
        }
    }

    [Serializable]
    public class CharacterSeparatedValuesExportFormatOptions
    {
        public string Delimiter { get; set; } = "\"";
        public string Separator { get; set; } = ",";
        public CrCSVExportModeEnum ExportMode { get; set; }
        public CrCSVExportSectionsOptionEnum ReportSectionsOption { get; set; }
        public CrCSVExportSectionsOptionEnum GroupSectionsOption { get; set; }
    }

    [Serializable]
    public class CharacterSeparatedValuesExportFormatOptionsClass : CharacterSeparatedValuesExportFormatOptions { }

    [Serializable]
    public class ISCRTextExportFormatOptions
    {
        public int CharactersPerInch { get; set; } = 12;
        public int LinesPerPage { get; set; } = 60;
    }

    [Serializable]
    public class TextExportFormatOptions : ISCRTextExportFormatOptions { }

    [Serializable]
    public class TextExportFormatOptionsClass : TextExportFormatOptions { }

    [Serializable]
    public class ExcelExportFormatOptions
    {
        public bool UseConstantColWidth { get; set; }
        public int ConstantColWidth { get; set; } = 720;
        public CrAreaSectionKindEnum BaseAreaType { get; set; } = CrAreaSectionKindEnum.crAreaSectionKindDetail;
        public int BaseAreaGroupNumber { get; set; }
        public CrExportPageAreaKindEnum ExportPageAreaPairType { get; set; } = CrExportPageAreaKindEnum.crExportPageAreaKindOncePerReport;
        public bool ExportPageBreaks { get; set; }
        public bool ConvertDatesToStrings { get; set; }
        public bool ShowGridlines { get; set; }
        public int StartPageNumber { get; set; }
        public int EndPageNumber { get; set; }
    }

    [Serializable]
    public class ExcelExportFormatOptionsClass : ExcelExportFormatOptions { }

    [Serializable]
    public class DataOnlyExcelExportFormatOptions
    {
        public bool UseConstantColWidth { get; set; }
        public int ConstantColWidth { get; set; } = 720;
        public CrAreaSectionKindEnum BaseAreaType { get; set; } = CrAreaSectionKindEnum.crAreaSectionKindDetail;
        public int BaseAreaGroupNumber { get; set; }
        public bool ExportObjectFormatting { get; set; } = true;
        public bool ExportImages { get; set; }
        public bool UseWorksheetFunctionsForSummaries { get; set; }
        public bool MaintainRelativeObjectPosition { get; set; }
        public bool MaintainColumnAlignment { get; set; }
        public bool ExportPageHeaderAndFooter { get; set; }
        public bool SimplifyPageHeaders { get; set; }
        public bool ShowGroupOutlines { get; set; }
    }

    [Serializable]
    public class DataOnlyExcelExportFormatOptionsClass : DataOnlyExcelExportFormatOptions { }
}
