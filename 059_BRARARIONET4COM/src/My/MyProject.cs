using Microsoft.VisualBasic.ApplicationServices;

namespace BRARARIO.NET4.COM.My
{
    /// <summary>
    /// The My.Application a Visual Basic library would have: Info describes this component's own
    /// assembly, so DirectoryPath is the folder it runs from.
    /// </summary>
    internal static class MyProject
    {
        internal static class Application
        {
            internal static readonly AssemblyInfo Info = new AssemblyInfo(typeof(MyProject).Assembly);
        }
    }
}
