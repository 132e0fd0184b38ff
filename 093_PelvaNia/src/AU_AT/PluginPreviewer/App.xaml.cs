namespace PelvaNia.AU_AT.PluginPreviewer {
    
    
    /// <summary>
    /// App
    /// </summary>
    public partial class App : System.Windows.Application {
    }
}
