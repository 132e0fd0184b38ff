/*
 * Creates an empty result set with the given column names, ready to be filled through AddRow.
 */
namespace ValmeVex.Data.MemoryDB
{
    public class Factory
    {
        public IResultSet NewResultSet(string[] columnNames)
        {
            ResultSet resultSet = new ResultSet();
            resultSet.SetColumns(columnNames);
            return resultSet;
        }
    }
}
