/*
 * Exposes a formula field to COM clients as a CrystalField; the constructor passes the document
 * and formula field to the base, whose name, type and length members apply unchanged.
 */
using System.Runtime.InteropServices;
using CrystalDecisions.ReportAppServer.ClientDoc;
using ISCRFormulaField = CrystalDecisions.ReportAppServer.DataDefModel.ISCRFormulaField;

namespace RenteTo.Reporting
{
  [ComVisible(true)]
  [Guid("88D12538-22C7-4CD1-ADB1-A3B13B8031B7")]
  public class CrystalFormulaField: CrystalField
  {
    //===============================================================================
    internal CrystalFormulaField(ISCDReportClientDocument reportClientDocument, ISCRFormulaField formulaField): base(reportClientDocument, formulaField)
    {
    }
  }
}
