/*
 * Gives COM clients access to one area of a Crystal Reports document, such as a report, page or
 * group header or footer or the detail area, found by a short code like "RH", "D" or "GH2b".
 * InternalGetAreaAndSectionIndex turns that code into an area kind, the area object and a
 * zero-based section index taken from trailing letters. Getters look the area up again on every
 * access. Setters call Load to clone the area, edit the clone's Format, then call SaveFormat to
 * hand that Format to the report area controller, so Load must come first. Flags travel as ints,
 * -1 for true and 0 for false.
 */
using System.Runtime.InteropServices;
using CrystalDecisions.ReportAppServer.ClientDoc;
using AreaSectionKind = CrystalDecisions.ReportAppServer.ReportDefModel.CrAreaSectionKindEnum;
using Array = System.Array;
using Convert = System.Convert;
using String = System.String;
using StringComparison = System.StringComparison;
using ArgumentException = System.ArgumentException;

namespace RenteTo.Reporting
{

  [ComVisible(true)]
  [Guid("B428DB0E-2F92-48C5-92FE-A5B2EAA50FA5")]
  public class CrystalArea
  {
    //===============================================================================
    internal ISCDReportClientDocument _reportClientDocument;
    /// <summary>
    /// The area code given at construction, not the area's display name; every lookup parses it
    /// again.
    /// </summary>
    internal string _areaName;
    /// <summary>
    /// The area as fetched by the last Load; SaveFormat names it as the target of the change. Null
    /// until Load runs.
    /// </summary>
    internal CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea _currentAreaObject;
    /// <summary>
    /// The clone made by Load that setters edit; only its Format is sent back by SaveFormat.
    /// </summary>
    internal CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea _modifiedAreaObject;

    //===============================================================================
    internal CrystalArea(ISCDReportClientDocument reportClientDocument, string areaName)
    {
      this._reportClientDocument = reportClientDocument;
      this._areaName = areaName;

      // The result is discarded; the call checks the code, so a bad name throws ArgumentException
      // here rather than on first use.
      InternalGetArea(this._reportClientDocument, areaName);
    }

    //===============================================================================
    internal static CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea InternalGetArea(ISCDReportClientDocument reportClientDocument, string areaName)
    {
      AreaSectionKind areaSectionKind;
      int areaSectionIndex;
      return InternalGetAreaAndSectionIndex(reportClientDocument, areaName, out areaSectionKind, out areaSectionIndex);

    }

    //===============================================================================
    /// <summary>
    /// Converts an alphabetical index to a numerical index in much the same way wihtin JET\...\Excel.
    /// </summary>
    static int InternalGetIndexFromAlpha(string alphaIndex)
    {
      // Letters form a bijective base-26 number, a to z being 1 to 26, shifted down by one at the
      // end: "a" gives 0, "z" 25, "aa" 26 (1 + 1*26 - 1), "ab" 27 (2 + 1*26 - 1). An empty string
      // returns -1, which is the index a code without section letters, such as "RH", gets.
      if (alphaIndex.Length == 0)
      {
        return -1;
      }

      var chars = alphaIndex.ToLower().ToCharArray();

      // Reversing puts the last letter first, so it gets weight 1, the one before it 26, and so
      // on.
      Array.Reverse(chars);

      int result = 0;
      int baseCounter = 1;
      foreach (char c in chars)
      {
        // Any non-letter aborts; inside InternalGetAreaAndSectionIndex this exception is caught
        // and replaced by the invalid-name one.
        if (c < 'a' || c > 'z')
        {
          throw new ArgumentException("Invalid alphaIndex", "alphaIndex");
        }
        int octet = Convert.ToByte(c) - 96;  // a = 97, 97 - 96 = 1

        result = result + (octet * baseCounter);
        baseCounter = baseCounter * 26;

      }

      return result - 1;
    }

    //===============================================================================
    internal static CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea InternalGetAreaAndSectionIndex(ISCDReportClientDocument reportClientDocument, string areaSectionName, out AreaSectionKind sectionKind, out int sectionIndex)
    {
      // Any exception inside, for instance from a null name, bad section letters, a missing group
      // number or a failing area lookup, is swallowed and replaced by the ArgumentException at the
      // end, which is also thrown when no prefix matches.
      try
      {
        //Search for Area or Section;

        if (areaSectionName.StartsWith("RH", StringComparison.OrdinalIgnoreCase))
        {
          // Two-letter prefixes match case-insensitively and the rest is section letters: "RHb"
          // gives the report header area with section index 1.
          sectionKind = AreaSectionKind.crAreaSectionKindReportHeader;
          sectionIndex = InternalGetIndexFromAlpha(areaSectionName.Substring(2));
          return reportClientDocument.ReportDefinition.ReportHeaderArea;
        }
        else if (areaSectionName.StartsWith("RF", StringComparison.OrdinalIgnoreCase))
        {
          sectionKind = AreaSectionKind.crAreaSectionKindReportFooter;
          sectionIndex = InternalGetIndexFromAlpha(areaSectionName.Substring(2));
          return reportClientDocument.ReportDefinition.ReportFooterArea;
        }
        else if (areaSectionName.StartsWith("PH", StringComparison.OrdinalIgnoreCase))
        {
          sectionKind = AreaSectionKind.crAreaSectionKindPageHeader;
          sectionIndex = InternalGetIndexFromAlpha(areaSectionName.Substring(2));
          return reportClientDocument.ReportDefinition.PageHeaderArea;
        }
        else if (areaSectionName.StartsWith("PF", StringComparison.OrdinalIgnoreCase))
        {
          sectionKind = AreaSectionKind.crAreaSectionKindPageFooter;
          sectionIndex = InternalGetIndexFromAlpha(areaSectionName.Substring(2));
          return reportClientDocument.ReportDefinition.PageFooterArea;
        }
        else if (areaSectionName.StartsWith("D", StringComparison.OrdinalIgnoreCase))
        {
          sectionKind = AreaSectionKind.crAreaSectionKindDetail;
          // Detail codes have a one-letter prefix, hence Substring(1): "Da" gives index 0, plain
          // "D" gives -1.
          sectionIndex = InternalGetIndexFromAlpha(areaSectionName.Substring(1));
          return reportClientDocument.ReportDefinition.DetailArea;
        }
        else if (areaSectionName.StartsWith("GH", StringComparison.OrdinalIgnoreCase))
        {
          sectionKind = AreaSectionKind.crAreaSectionKindGroupHeader;

          String workArea = areaSectionName.Substring(2);

          int pos = -1;
          // Leaves pos at the first non-digit, or at the end if the rest is all digits; for
          // "GH2b", workArea is "2b" and pos stops at 1.
          while (++pos < workArea.Length)
          {
            if (workArea[pos] < '0' || workArea[pos] > '9')
            {
              break;
            }

          }

          String alphaSectionIndex = workArea.Substring(pos);

          workArea = workArea.Substring(0, pos);

          // Group numbers in the code start at 1 and the indexer at 0, so "GH2b" selects
          // GroupHeaderArea[1] with section index 1. With no digits, as in "GHa", workArea is
          // empty and double.Parse throws, ending in the invalid-name error.
          int groupNumber = ((int)double.Parse(workArea)) - 1;

          sectionIndex = InternalGetIndexFromAlpha(alphaSectionIndex);
          return reportClientDocument.ReportDefinition.GroupHeaderArea[groupNumber];
        }
        else if (areaSectionName.StartsWith("GF", StringComparison.OrdinalIgnoreCase))
        {
          sectionKind = AreaSectionKind.crAreaSectionKindGroupFooter;

          String workArea = areaSectionName.Substring(2);

          int pos = -1;
          while (++pos < workArea.Length)
          {
            if (workArea[pos] < '0' || workArea[pos] > '9')
            {
              break;
            }

          }

          String alphaSectionIndex = workArea.Substring(pos);

          workArea = workArea.Substring(0, pos);

          int groupNumber = ((int)double.Parse(workArea)) - 1;

          sectionIndex = InternalGetIndexFromAlpha(alphaSectionIndex);
          return reportClientDocument.ReportDefinition.GroupFooterArea[groupNumber];
        }
      }
      catch
      {

      }
      throw new ArgumentException(string.Format("\"{0}\" is not a valid area or section name.", areaSectionName), "areaSectionName");

    }

    //===============================================================================
    internal CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea AreaObject
    {
      get
      {
        // Nothing is cached: each access parses the name and fetches the area from the document
        // again.
        return InternalGetArea(this._reportClientDocument, this._areaName);
      }
    }

    //===============================================================================
    internal CrystalDecisions.ReportAppServer.ReportDefModel.ISCRArea Load()
    {
      // get the current area properties and keep a copy
      this._currentAreaObject = InternalGetArea(this._reportClientDocument, this._areaName);
      // Editing a clone leaves _currentAreaObject as the unmodified area, which SaveFormat passes
      // as the target of SetProperty.
      this._modifiedAreaObject = this._currentAreaObject.Clone(true);

      // return the area object to be used for modification
      return this._modifiedAreaObject;
    }
    
    //===============================================================================
    internal void SaveFormat()
    {
      // Sends the clone's whole Format in one call, so all format edits made since Load go
      // together. Needs a prior Load; both fields are null before it.
      this._reportClientDocument.ReportDefController.ReportAreaController.SetProperty(this._currentAreaObject, CrystalDecisions.ReportAppServer.Controllers.CrReportAreaPropertyEnum.crReportAreaPropertyFormat, this._modifiedAreaObject.Format);

    }

    #region Data Members
    //===============================================================================
    /// <summary>
    /// Name of area
    /// </summary>
    public string Name
    {
      get
      {
        Report.Trace(this);
        // Returns the stored code, not the area's name property, so it still returns the code
        // after the setter runs.
        return this._areaName;
      }
      set
      {
        Report.Trace(this, value);

        // _areaName stays the area code that AreaObject looks the area up by; the new name goes to the
        // area itself.
        this._reportClientDocument.ReportDefController.ReportAreaController.SetProperty(this.AreaObject, CrystalDecisions.ReportAppServer.Controllers.CrReportAreaPropertyEnum.crReportAreaPropertyName, value);
      }
    }

    //===============================================================================
    /// <summary>
    /// If true new page is enabled after the area
    /// </summary>
    public int EnableNewPageAfter
    {
      get
      {
        Report.Trace(this);
        // True is returned as -1 and false as 0, the VB convention for booleans.
        return this.AreaObject.Format.EnableNewPageAfter ? -1 : 0;
      }
      set
      {
        Report.Trace(this, value);

        // Any nonzero value counts as true. The edit lands on the clone from Load and is sent by
        // SaveFormat below.
        this.Load().Format.EnableNewPageAfter = (value != 0);

        this.SaveFormat();

      }
    }

    //===============================================================================
    /// <summary>
    /// Will reset the page number after the area
    /// </summary>
    public int EnableResetPageNumberAfter
    {
      get
      {
        Report.Trace(this);
        return this.AreaObject.Format.EnableResetPageNumberAfter ? -1 : 0;
      }
      set
      {
        Report.Trace(this, value);

        this.Load().Format.EnableResetPageNumberAfter = (value != 0);

        this.SaveFormat();

      }
    }

    #endregion Data Members
  }
}
