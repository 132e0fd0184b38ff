/*
 * Exposes a line object to COM clients as a CrystalReportObject; the constructor hands the
 * document and line to the base class and adds no members.
 */
using System.Runtime.InteropServices;
using CrystalDecisions.ReportAppServer.ClientDoc;
using ISCRLineObject = CrystalDecisions.ReportAppServer.ReportDefModel.ISCRLineObject;

namespace RenteTo.Reporting
{
  [ComVisible(true)]
  [Guid("92880F0F-8AF0-4E3A-9C08-338498FD6EDB")]
  public class CrystalLineObject:CrystalReportObject
  {


    internal CrystalLineObject(ISCDReportClientDocument reportClientDocument, ISCRLineObject lineObject):base (reportClientDocument, lineObject )
    {
    }

  }
}
