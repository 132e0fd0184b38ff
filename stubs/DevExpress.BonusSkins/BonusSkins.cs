// Stand-in for DevExpress.BonusSkins (DevExpress WinForms): registers the bonus skin names.
using DevExpress.Skins;

namespace DevExpress.UserSkins
{
    public static class BonusSkins
    {
        public static void Register()
        {
            foreach (var name in new[] { "Caramel", "Coffee", "Money Twins" })
                SkinManager.Default.RegisterSkin(name, "Bonus Skins");
        }
    }
}
