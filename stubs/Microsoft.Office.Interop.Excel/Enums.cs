// Stands in for the enumerations of Microsoft Excel's interop assembly (the members the code uses,
// with Excel's numbers).
namespace Microsoft.Office.Interop.Excel
{
    public enum XlApplicationInternational { xlCountryCode = 1, xlCountrySetting = 2, xlDecimalSeparator = 3, xlThousandsSeparator = 4, xlListSeparator = 5, xlDateSeparator = 17 }
    public enum XlAutoFillType { xlFillDefault = 0, xlFillCopy = 1 }
    public enum XlFillWith { xlFillWithAll = -4104, xlFillWithContents = 2, xlFillWithFormats = -4122 }
    public enum XlBorderWeight { xlHairline = 1, xlThin = 2, xlMedium = -4138, xlThick = 4 }
    public enum XlBordersIndex { xlEdgeLeft = 7, xlEdgeTop = 8, xlEdgeBottom = 9, xlEdgeRight = 10, xlInsideVertical = 11, xlInsideHorizontal = 12 }
    public enum XlCalculation { xlCalculationAutomatic = -4105, xlCalculationManual = -4135, xlCalculationSemiautomatic = 2 }
    public enum XlCalculationState { xlDone = 0, xlCalculating = 1, xlPending = 2 }
    public enum XlCellInsertionMode { xlOverwriteCells = 0, xlInsertDeleteCells = 1, xlInsertEntireRows = 2 }
    public enum XlCellType { xlCellTypeBlanks = 4, xlCellTypeConstants = 2, xlCellTypeFormulas = -4123, xlCellTypeLastCell = 11, xlCellTypeVisible = 12 }
    public enum XlCmdType { xlCmdCube = 1, xlCmdSql = 2, xlCmdTable = 3, xlCmdDefault = 4 }
    public enum XlConsolidationFunction { xlSum = -4157, xlCount = -4112, xlAverage = -4106, xlMax = -4136, xlMin = -4139 }
    public enum XlDeleteShiftDirection { xlShiftToLeft = -4159, xlShiftUp = -4162 }
    public enum XlInsertShiftDirection { xlShiftDown = -4121, xlShiftToRight = -4161 }
    public enum XlDirection { xlDown = -4121, xlToLeft = -4159, xlToRight = -4161, xlUp = -4162 }
    public enum XlFileFormat
    {
        xlWorkbookNormal = -4143, xlHtml = 44, xlWebArchive = 45, xlOpenXMLWorkbook = 51, xlOpenXMLWorkbookMacroEnabled = 52,
        xlOpenXMLTemplateMacroEnabled = 53, xlOpenXMLTemplate = 54, xlOpenXMLAddIn = 55, xlExcel8 = 56, xlExcel12 = 50, xlCSV = 6
    }
    public enum XlFixedFormatType { xlTypePDF = 0, xlTypeXPS = 1 }
    public enum XlFixedFormatQuality { xlQualityStandard = 0, xlQualityMinimum = 1 }
    public enum XlFindLookIn { xlFormulas = -4123, xlValues = -4163, xlComments = -4144 }
    public enum XlLookAt { xlWhole = 1, xlPart = 2 }
    public enum XlSearchOrder { xlByRows = 1, xlByColumns = 2 }
    public enum XlSearchDirection { xlNext = 1, xlPrevious = 2 }
    public enum XlFormatConditionType { xlCellValue = 1, xlExpression = 2 }
    public enum XlLineStyle { xlContinuous = 1, xlLineStyleNone = -4142, xlDash = -4115, xlDot = -4118 }
    public enum XlListObjectSourceType { xlSrcExternal = 0, xlSrcRange = 1, xlSrcXml = 2, xlSrcQuery = 3 }
    public enum XlYesNoGuess { xlGuess = 0, xlYes = 1, xlNo = 2 }
    public enum XlMousePointer { xlDefault = -4143, xlWait = 2, xlNorthwestArrow = 1, xlIBeam = 3 }
    public enum XlPasteType { xlPasteAll = -4104, xlPasteValues = -4163, xlPasteFormats = -4122, xlPasteFormulas = -4123 }
    public enum XlPasteSpecialOperation { xlPasteSpecialOperationNone = -4142, xlPasteSpecialOperationAdd = 2 }
    public enum XlPivotFieldOrientation { xlHidden = 0, xlRowField = 1, xlColumnField = 2, xlPageField = 3, xlDataField = 4 }
    public enum XlPivotTableSourceType { xlDatabase = 1, xlExternal = 2, xlConsolidation = 3 }
    public enum XlPivotTableVersionList { xlPivotTableVersion2000 = 0, xlPivotTableVersion10 = 1, xlPivotTableVersion11 = 2, xlPivotTableVersion12 = 3 }
    public enum XlRangeAutoFormat { xlRangeAutoFormatNone = -4142, xlRangeAutoFormatClassic1 = 1 }
    public enum XlReferenceStyle { xlA1 = 1, xlR1C1 = -4150 }
    public enum XlSaveAsAccessMode { xlNoChange = 1, xlShared = 2, xlExclusive = 3 }
    public enum XlSheetType { xlWorksheet = -4167, xlChart = -4109 }
    public enum XlSheetVisibility { xlSheetVisible = -1, xlSheetHidden = 0, xlSheetVeryHidden = 2 }
    public enum XlSortOrder { xlAscending = 1, xlDescending = 2 }
    public enum XlSourceType { xlSourceWorkbook = 0, xlSourceSheet = 1, xlSourceRange = 4 }
    public enum XlHtmlType { xlHtmlStatic = 0, xlHtmlCalc = 1 }
    public enum XlThemeColor { xlThemeColorDark1 = 1, xlThemeColorLight1 = 2, xlThemeColorDark2 = 3, xlThemeColorLight2 = 4 }
    public enum XlWindowState { xlMaximized = -4137, xlMinimized = -4140, xlNormal = -4143 }

    /// <summary>Excel's loose constants.</summary>
    public enum Constants { xlNone = -4142, xlSolid = 1, xlCenter = -4108, xlLeft = -4131, xlRight = -4152, xlAutomatic = -4105 }
}
