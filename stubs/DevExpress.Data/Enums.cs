// Stand-in for DevExpress.Data (DevExpress WinForms): the shared enumerations the launcher sets.
namespace DevExpress.Utils
{
    public enum DefaultBoolean { True, False, Default }

    public enum FormatType { None, Numeric, DateTime, Custom }

    public enum HorzAlignment { Default, Near, Center, Far }
}
