/*
 * Names the menu text files and JSON files the launcher reads; the link and module loaders read
 * their lines from the Link and Module files.
 */
namespace Sage.Erp100.Launcher.Data
{
    public static class MenuFile
    {
        public const string File = "mnufile.txt";

        public const string Button = "mnubtn.txt";

        public const string Module = "mnumod.txt";

        public const string Help = "mnuhlp.txt";

        public const string Link = "mnulnk.txt";

        public const string Recent = "recent.json";

        public const string Favorites = "favorites.json";

        public const string PublicFavorites = "public.favorites.json";

        public const string FavoritesImport = "favorites.import.json";

        public const string Popups = "webpopups.json";
    }
}
