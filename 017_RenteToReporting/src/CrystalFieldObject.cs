/*
 * Exposes the font and the number and date formatting of a field object on a report to COM
 * clients. Each getter reads this.ReportObject, casts it to ISCRFieldObject and drills into
 * FontColor, or into FieldFormat and then its NumericFormat or DateFormat, casting each step to
 * its interface. Each setter instead edits the object returned by the inherited Load and then
 * calls Save. A setter thus makes its own Load and Save pair, and setting several properties
 * repeats that pair for each one. Library enums are passed as ints and flags as -1 for true and 0
 * for false.
 */
using System.Runtime.InteropServices;
using CrystalDecisions.ReportAppServer.ClientDoc;
using FieldObject = CrystalDecisions.ReportAppServer.ReportDefModel.FieldObject;
using ISCRFieldObject = CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldObject;
using ISCRFormulaFieldObject = CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFormulaFieldObject;
using ISCRFormulaField = CrystalDecisions.ReportAppServer.DataDefModel.ISCRFormulaField;
using CrNumberRoundingTypeEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrRoundingTypeEnum;
using CrNumberNegativeTypeEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrNegativeTypeEnum;
using CrDateSystemDefaultTypeEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrDateSystemDefaultTypeEnum;
using CrDateOrderEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrDateOrderEnum;
using CrMonthFormatEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrMonthFormatEnum;
using CrDayFormatEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrDayFormatEnum;
using CrYearFormatEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrYearFormatEnum;
using CrDayOfWeekTypeEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrDayOfWeekTypeEnum;
using CrDayOfWeekPositionEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrDayOfWeekPositionEnum;
using CrDateCalendarTypeEnum = CrystalDecisions.ReportAppServer.ReportDefModel.CrDateCalendarTypeEnum;
using Convert = System.Convert;
using Trace = System.Diagnostics.Trace;

namespace RenteTo.Reporting
{
  /// <summary>
  /// Derives from CrystalReportObject, whose ReportObject, Load and Save carry every property here;
  /// the constructor only forwards the document and field object.
  /// </summary>
  [ComVisible(true)]
  [Guid("4EE67872-94EA-4B79-93DE-48EBB1162E81")]
  public class CrystalFieldObject: CrystalReportObject
  {
    //===============================================================================
    internal CrystalFieldObject(ISCDReportClientDocument reportClientDocument, FieldObject fieldObject): base(reportClientDocument, fieldObject)
    {
    }
    
    #region Data Members

    //===============================================================================
    /// <summary>
    /// If true the text of the field will be in bold.
    /// </summary>
    public int FontBold
    {
      get
      {
        Report.Trace(this);
        // Reads the Bold flag of the font inside FontColor and maps it to -1 or 0.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFontColor)((ISCRFieldObject)this.ReportObject).FontColor).Font.Bold ? -1 : 0;
      }
      set
      {
        // Unlike the getter, which reads ReportObject, the setter edits the object returned by
        // Load.
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFontColor)((ISCRFieldObject)this.Load()).FontColor).Font.Bold = (value != 0);
        // Any nonzero value turns bold on and 0 turns it off; Save follows the edit, as in every
        // setter here.
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// The size of the text in points. 
    /// </summary>
    public decimal FontSize
    {
      get
      {
        Report.Trace(this);
        // Size in points as the library's decimal, passed through unchanged in both directions.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFontColor)((ISCRFieldObject)this.ReportObject).FontColor).Font.Size;
      }
      set
      {
        // FontSize is decimal while the flags are int, so a size such as 10.5 keeps its fraction
        // for COM clients.
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFontColor)((ISCRFieldObject)this.Load()).FontColor).Font.Size = value;
        // This class applies no range check to the size before it is stored.
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// The number of decimal places to be specified.
    /// </summary>
    public int DecimalPlaces
    {
      // The casts assume the wrapped object is a field object carrying a numeric format; a COM
      // object that does not support an interface makes the cast throw InvalidCastException.
      get
      {
        Report.Trace(this);
        // Numeric settings live under FieldFormat.NumericFormat; this returns the NDecimalPlaces
        // count from there.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).NumericFormat).NDecimalPlaces;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).NumericFormat).NDecimalPlaces = value;
        // No bounds check here; the int goes to NDecimalPlaces as given.
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// Number Formats
    /// </summary>
    public int RoundingFormat
    {
      get
      {
        Report.Trace(this);
        // The rounding enum is returned as its int value.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).NumericFormat).RoundingFormat;
      }
      set
      {
        // Casting an int to an enum in C# does not check the value, so any int, member or not,
        // reaches RoundingFormat; the same holds for every enum setter below.
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).NumericFormat).RoundingFormat=(CrNumberRoundingTypeEnum)value;
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// The character that is to be used as the decimal symbol.
    /// </summary>
    public string DecimalSymbol
    {
      get
      {
        Report.Trace(this);
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).NumericFormat).DecimalSymbol;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).NumericFormat).DecimalSymbol = value;
        // The string is stored as given; this class does not reject an empty or multi-character
        // value.
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// Negative Formats
    /// </summary>
    public int NegativeFormat
    {
      get
      {
        Report.Trace(this);
        // Returned as the int value of the library's negative-number enum.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).NumericFormat).NegativeFormat;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).NumericFormat).NegativeFormat=(CrNumberNegativeTypeEnum)value;
        // As with RoundingFormat, the int is cast to the enum without a check.
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// The character that will be used as the thousands separator.
    /// </summary>
    public string ThousandSymbol
    {
      get
      {
        Report.Trace(this);
        // Separate from the ThousandsSeparators flag below; changing one leaves the other as it
        // is.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).NumericFormat).ThousandSymbol;
      }
      set
      {
        // Stored as given, like DecimalSymbol.
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).NumericFormat).ThousandSymbol = value;
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// If true then thousand separators will be inserted into the number.
    /// </summary>
    public int ThousandsSeparators
    {
      get
      {
        Report.Trace(this);
        // The library flag is ThousandsSeparator; it is returned as -1 when set and 0 otherwise.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).NumericFormat).ThousandsSeparator ? -1 : 0;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRNumericFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).NumericFormat).ThousandsSeparator = (value != 0);
        // Nonzero enables separators, 0 disables them.
        this.Save();
      }
    }

    //===============================================================================
    /// <summary>
    /// Date Formats Options
    /// </summary>
    public int DateSystemDefaultType
    {
      get
      {
        Report.Trace(this);
        // Date settings live under FieldFormat.DateFormat, cast to ISCRDateFieldFormat; this
        // returns its system default type as an int.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).SystemDefaultType;
      }
      set
      {
        // From here on every property goes through DateFormat instead of NumericFormat; the cast
        // chain is otherwise the same.
        Report.Trace(this, value);
       ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).SystemDefaultType=(CrDateSystemDefaultTypeEnum)value;
        this.Save();
      }

    }
    //===============================================================================
    /// <summary>
    /// Date Formats Options
    /// </summary>
    public int DateOrder
    {
      get
      {
        Report.Trace(this);
        // Returned as the int value of CrDateOrderEnum.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DateOrder;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DateOrder=(CrDateOrderEnum)value;
        this.Save();
      }
    }
    //===============================================================================
    public int MonthFormat
    {
      get
      {
        Report.Trace(this);
        // Month, day and year formats follow one pattern: the getter returns the enum as an int,
        // the setter casts the int back and saves.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).MonthFormat;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).MonthFormat=(CrMonthFormatEnum)value;
        this.Save();
      }

    }

    //===============================================================================
    public int DayFormat
    {
      get
      {
        Report.Trace(this);
        // Returned as the int value of CrDayFormatEnum.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DayFormat;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DayFormat=(CrDayFormatEnum)value;
        this.Save();
      }

    }

    //===============================================================================
    public int YearFormat
    {
      get
      {
        Report.Trace(this);
        // Returned as the int value of CrYearFormatEnum.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).YearFormat;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).YearFormat=(CrYearFormatEnum)value;
        this.Save();
      }
    }

    //===============================================================================
    public int DayOfWeekType
    {
      get
      {
        Report.Trace(this);
        // The day-of-week options are enum ints like the other date options, while the separator
        // after them is a string.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DayOfWeekType;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DayOfWeekType=(CrDayOfWeekTypeEnum)value;
        this.Save();
      }

    }

    //===============================================================================
    public int DayOfWeekPosition
    {
      get
      {
        Report.Trace(this);
        // Returned as the int value of CrDayOfWeekPositionEnum.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DayOfWeekPosition;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DayOfWeekPosition=(CrDayOfWeekPositionEnum)value;
        this.Save();
      }
    }

    //===============================================================================
    public string DayOfWeekSeparator
    {
      get
      {
        Report.Trace(this);
        // Separator strings pass through unchanged in both directions.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DayOfWeekSeparator;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DayOfWeekSeparator=value;
        // Assigned as given; this class does not check for null.
        this.Save();
      }
    }

    //===============================================================================
    public string DatePrefixSeparator
    {
      get
      {
        Report.Trace(this);
        // Prefix, first, second and suffix separators are four independent strings on DateFormat,
        // each written with its own Load and Save.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DatePrefixSeparator;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DatePrefixSeparator=value;
        this.Save();
      }
    }

    //===============================================================================
    public string DateFirstSeparator
    {
      get
      {
        Report.Trace(this);
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DateFirstSeparator;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DateFirstSeparator=value;
        // First and second separators are set independently; changing one leaves the other as it
        // was.
        this.Save();
      }
    }

    //===============================================================================
    public string DateSecondSeparator
    {
      get
      {
        Report.Trace(this);
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DateSecondSeparator;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DateSecondSeparator=value;
        this.Save();
      }
    }

    //===============================================================================
    public string DateSuffixSeparator
    {
      get
      {
        Report.Trace(this);
        // Read from the same DateFormat object as the other separators.
        return ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).DateSuffixSeparator;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).DateSuffixSeparator=value;
        this.Save();
      }
    }

    //===============================================================================
    public int CalendarType
    {
      get
      {
        Report.Trace(this);
        // Returned as the int value of CrDateCalendarTypeEnum.
        return (int)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.ReportObject).FieldFormat).DateFormat).CalendarType;
      }
      set
      {
        Report.Trace(this, value);
        ((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRDateFieldFormat)((CrystalDecisions.ReportAppServer.ReportDefModel.ISCRFieldFormat)((ISCRFieldObject)this.Load()).FieldFormat).DateFormat).CalendarType=(CrDateCalendarTypeEnum)value;
        // Like every date setter, it writes through Load and then Save.
        this.Save();
      }
    }

    #endregion Data Members

  }
}
