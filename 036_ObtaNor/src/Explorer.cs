using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
namespace ObtaNor
{
    /// <summary>
    /// The explorer's automation interface.
    /// </summary>
    [ComImport, Guid("754912AE-2CEC-466A-8FEC-EAE3DA6D2365"), TypeLibType((short)0x1040)]
    public interface IExplorer
    {
        [DispId(1)]
        string Title { [return: MarshalAs(UnmanagedType.BStr)] [DispId(1)] get; [param: In] [param: MarshalAs(UnmanagedType.BStr)] [DispId(1)] set; }

        [DispId(2)]
        string HelpFile { [return: MarshalAs(UnmanagedType.BStr)] [DispId(2)] get; [param: In] [param: MarshalAs(UnmanagedType.BStr)] [DispId(2)] set; }

        [DispId(3)]
        void Connect([In] [MarshalAs(UnmanagedType.BStr)] string Product, [In] [MarshalAs(UnmanagedType.BStr)] string User, [In] [MarshalAs(UnmanagedType.BStr)] string Password, [In] [MarshalAs(UnmanagedType.BStr)] string Company);

        [DispId(4)]
        bool Admin { [DispId(4)] get; [param: In] [DispId(4)] set; }

        [DispId(5)]
        void Disconnect();

        [DispId(6)]
        void LoadView([In] [MarshalAs(UnmanagedType.BStr)] string Path, [In] [MarshalAs(UnmanagedType.BStr)] string View, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Params);

        [DispId(7)]
        void BringToFront();

        [DispId(16)]
        void Refresh();

        [DispId(17)]
        void ConnectEx([In] [MarshalAs(UnmanagedType.BStr)] string Product, [In] [MarshalAs(UnmanagedType.BStr)] string User, [In] [MarshalAs(UnmanagedType.BStr)] string Password, [In] [MarshalAs(UnmanagedType.BStr)] string Company, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param1, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param2, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param3, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param4, [Optional] [In] [MarshalAs(UnmanagedType.Struct)] object Param5);
    }

    [ComImport, Guid("754912AE-2CEC-466A-8FEC-EAE3DA6D2365"), CoClass(typeof(ExplorerClass))]
    public interface Explorer : IExplorer, IExplorerEvents_Event
    {
    }

    [ComImport, Guid("3C97E526-49E5-4D3A-8CA1-B3516A142E70"), CoClass(typeof(ColumnsClass))]
    public interface Columns : IColumns
    {
    }

    [ComImport, Guid("4E2F8386-3E1A-4DC5-AC01-859246FEAF25"), CoClass(typeof(VisibleColumnsClass))]
    public interface VisibleColumns : IVisibleColumns
    {
    }

    [ComImport, Guid("6AA21A5D-0DDD-4395-B110-73CE00F801FB"), CoClass(typeof(DataClass))]
    public interface Data : IData
    {
    }

    /// <summary>
    /// One column of a view, as Find returns it.
    /// </summary>
    [ComImport, Guid("2A2F3C54-2139-40FE-B828-AA6038F1FDB7"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface Column
    {
    }
}
