/*
 * Defines enums for sort order, element kind and search mode, where several names are aliases that
 * share one value.
 */
namespace Sage.Erp100.Launcher.Data
{
    public enum ElementSortOrder
    {
        Natural,
        Alpha,
        /// <summary>
        /// These aliases equal Natural or Alpha, so no comparison can tell them apart.
        /// </summary>
        Default = Natural,
        Alphabetical = Alpha,
        ByDescription = Alpha
    }

    public enum ElementType
    {
        Module,
        Menu,
        Task,
        Link,
        IdList,
        Space,
        Folder,
        Heading,
        Favorite,
        FavoriteBlank,
        File,
        Program,
        Url,
        HtmlPage,
        ModuleLink,
        TextHandler,
        WebShortcut,
        WindowsShortcut,
        Separator = Space,
        Spacer = Space,
        SubItem = Folder,
        Popup = Folder,
        FavoriteFolder = Folder,
        FavoriteGroup = Folder,
        LaunchTask = Task,
        Pidl = IdList,
        PidlHandler = IdList,
        /// <summary>
        /// Sits at int.MaxValue, away from real kinds, and marks elements whose parsing failed so
        /// that loaders can remove them.
        /// </summary>
        Exception = 0x7fffffff
    }

    public enum FindType
    {
        TaskId,
        Description,
        Any
    }
}
