using System.Windows.Controls;
using Workbook = Microsoft.Office.Interop.Excel.Workbook;

namespace Evdavia.NET.WpfUi.Publishing
{
    /// <summary>
    /// Lists the distribution directives in the given folder, for allocating them to a reporting unit
    /// of the workbook's reporting tree.
    /// </summary>
    public class ucSetupDistRptUnit : UserControl
    {
        Workbook _workbook;

        public ManageDistDirectivesBackEnd DataSource { get; } = new ManageDistDirectivesBackEnd();

        public ucSetupDistRptUnit(Workbook workbook, string distributionPath)
        {
            _workbook = workbook;
            DataSource.LoadDirectives(distributionPath);
            Content = new ListBox { ItemsSource = DataSource.DistDirectives, DisplayMemberPath = "Name", SelectionMode = SelectionMode.Multiple };
        }
    }
}
