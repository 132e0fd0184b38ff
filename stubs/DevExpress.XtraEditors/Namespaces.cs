// Stand-in for DevExpress.XtraEditors (DevExpress WinForms): namespaces the launcher imports
// without using a type of them.
namespace DevExpress.XtraSplashScreen { internal static class NamespaceMarker { } }
namespace DevExpress.XtraTab.Drawing { internal static class NamespaceMarker { } }
