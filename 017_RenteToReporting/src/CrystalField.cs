/*
 * Wraps a data-definition field for COM clients as a read-only view of its name, type code and
 * length, each read from the wrapped field on every access.
 */
using System.Runtime.InteropServices;

using CrystalDecisions.ReportAppServer.ClientDoc;
using ISCRField = CrystalDecisions.ReportAppServer.DataDefModel.ISCRField;
using Trace = System.Diagnostics.Trace;

namespace RenteTo.Reporting
{

  [ComVisible(true)]
  [Guid("E06B9011-FEF1-4598-8E93-14C161963BD7")]
  public class CrystalField
  {
    //===============================================================================
    internal ISCDReportClientDocument _reportClientDocument;
    /// <summary>
    /// The field every property reads from; values are fetched at each access rather than stored
    /// here.
    /// </summary>
    internal ISCRField _field;

    //===============================================================================
    internal CrystalField(ISCDReportClientDocument reportClientDocument, ISCRField field)
    {
      this._reportClientDocument = reportClientDocument;
      this._field = field;
    }

    #region Data Members

    //===============================================================================
    /// <summary>
    /// Name of Field
    /// </summary>
    public string Name
    {
      get
      {
        Report.Trace(this);
        return this._field.Name;
      }
    }

    //===============================================================================
    /// <summary>
    /// Valuetype
    /// </summary>
    public int ValueType
    {
      get
      {
        Report.Trace(this);
        // The library's type enum is cast to int so COM clients get a plain number.
        return (int)(this._field.Type);
      }
    }

    //===============================================================================
    /// <summary>
    /// Length
    /// </summary>
    public int Length
    {
      get
      {
        Report.Trace(this);
        // Passed straight through from the wrapped field.
        return this._field.Length;
      }
    }

    #endregion Data Members

  }
}
