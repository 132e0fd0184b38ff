// WPF's System.Windows also holds classes named Localization and DependencyPropertyHelper: these
// names mean the console's string lookup and the DevExpress property helper.
global using Localization = PelvaNia.AT_AU.Util.Resources.Localization;
global using DependencyPropertyHelper = DevExpress.Xpf.Core.Native.DependencyPropertyHelper;
