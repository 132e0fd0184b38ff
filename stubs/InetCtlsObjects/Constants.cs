// Stands in for the Internet Transfer Control's type library (InetCtlsObjects): the two constant sets
// the transfer component's interface uses.
namespace InetCtlsObjects
{
    /// <summary>How a fetched response is returned: as text or as bytes.</summary>
    public enum DataTypeConstants
    {
        icString = 0,
        icByteArray = 1
    }

    /// <summary>How the Internet is reached: the system's setting, directly, or through a named proxy.</summary>
    public enum AccessConstants
    {
        icUseDefault = 0,
        icDirect = 1,
        icNamedProxy = 2
    }
}
