namespace Evdavia.UNISQL.Interfaces
{
    /// <summary>
    /// A data type token of CAST; the sized kinds carry "(n)" or "(n,m)".
    /// </summary>
    public interface IDataType { }
    public interface IDataType_1Dimension
    {
        int Size { get; set; }
        bool HasSize { get; set; }
    }
    public interface IDataType_2Dimension
    {
        int Size { get; set; }
        int Precision { get; set; }
        bool HasSize { get; set; }
    }
}
