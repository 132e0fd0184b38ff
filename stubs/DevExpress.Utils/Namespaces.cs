// Stand-in for DevExpress.Utils (DevExpress WinForms): namespaces the launcher imports without
// using a type of them.
namespace DevExpress.Utils.Svg { internal static class NamespaceMarker { } }
namespace DevExpress.Utils.Drawing { internal static class NamespaceMarker { } }
namespace DevExpress.Utils.Taskbar { internal static class NamespaceMarker { } }
namespace DevExpress.Utils.ToastNotifications { internal static class NamespaceMarker { } }
namespace DevExpress.Utils.Localization { internal static class NamespaceMarker { } }
