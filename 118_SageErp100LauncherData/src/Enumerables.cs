namespace Sage.Erp100.Launcher.Data
{
    public enum ElementSortOrder
    {
        Natural,
        Alpha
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
        /// <summary>
        /// Exception sits at int.MaxValue, far from the real kinds, and marks lines that failed to
        /// parse; loaders remove such elements.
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
