/*
 * Completes a row-number filter. TABLEROWNUMBERS already recorded the table, and IN adds its row
 * numbers. It returns the CONDITIONIN stage so AND, GROUPBY or Execute can follow.
 */
namespace ValmeVex.Data.MemoryDB
{
    internal class CONDITIONTABLEROWNUMBERS : ICONDITIONTABLEROWNUMBERS
    {
        internal CONDITIONTABLEROWNUMBERS(ISELECTInternals select)
        {
            _select = select;
        }

        public ICONDITIONIN IN(int[] rowNumbers)
        {
            _select.AddRowsForTableForWhichToFilterOutRows(rowNumbers);
            return new CONDITIONIN(_select);
        }

        private ISELECTInternals _select;

    }
}
