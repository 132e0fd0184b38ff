// Stand-in for DevExpress.Utils (DevExpress WinForms): the menu-manager contract that editors
// are given to show their menus through.
namespace DevExpress.Utils.Menu
{
    public interface IDXMenuManager
    {
    }
}
