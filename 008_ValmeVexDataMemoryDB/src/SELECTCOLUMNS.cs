/*
 * Gives a step whose only move is FROM, which records the source table in the shared SELECT state
 * and returns the FROM stage.
 */
using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    class SELECTCOLUMNS : ISELECTCOLUMNS
    {
        ISELECTInternals _select;

        internal SELECTCOLUMNS(ISELECTInternals select)
        {
            _select = select;
        }

        public IFROM FROM(string tableName)
        {
            var result = new FROM(_select);
            _select.SetFROMTableName(tableName);
            return result;
        }
    }
}
