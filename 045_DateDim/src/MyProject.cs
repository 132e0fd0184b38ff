using Microsoft.VisualBasic.ApplicationServices;

namespace DateDim.My
{
    /// <summary>
    /// The Visual Basic My.Application object the module reads its command line from.
    /// </summary>
    internal static class MyProject
    {
        internal static readonly ConsoleApplicationBase Application = new ConsoleApplicationBase();
    }
}
