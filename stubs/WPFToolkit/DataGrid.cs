// Stands in for the WPF Toolkit's data grid: the grid that WPF 4 took over, handed on to it.
namespace Microsoft.Windows.Controls
{
    public class DataGrid : System.Windows.Controls.DataGrid { }
}
