// Stands in for DevExpress WPF 12.1 core (DevExpress.Xpf.Core.v12.1): the message box, the
// dispatcher pump, the toolbox attributes and the typed dependency-property helper.
using System;
using System.Windows;
using System.Windows.Threading;

namespace DevExpress.Utils
{
    [AttributeUsage(AttributeTargets.Class)]
    public class ToolboxTabNameAttribute : Attribute
    {
        public ToolboxTabNameAttribute(string tabName) { TabName = tabName; }
        public string TabName { get; }
    }
}

namespace DevExpress.Xpf.Core
{
    [AttributeUsage(AttributeTargets.Class)]
    public class DXToolboxBrowsableAttribute : Attribute { }

    /// <summary>Themed message box: hands on to the WPF message box.</summary>
    public static class DXMessageBox
    {
        public static MessageBoxResult Show(string message, string caption, MessageBoxButton button, MessageBoxImage icon)
        {
            return MessageBox.Show(message, caption, button, icon);
        }
    }

    /// <summary>Lets the dispatcher handle what is queued down to background priority, then returns.</summary>
    public static class DispatcherHelper
    {
        public static void DoEvents()
        {
            var frame = new DispatcherFrame();
            Dispatcher.CurrentDispatcher.BeginInvoke(DispatcherPriority.Background, new Action(() => frame.Continue = false));
            Dispatcher.PushFrame(frame);
        }
    }
}

namespace DevExpress.Xpf.Core.Native
{
    public delegate TProperty CoercePropertyValueCallback<TOwner, TProperty>(TOwner owner, TProperty value);

    public class DependencyPropertyChangedEventArgs<T> : EventArgs
    {
        public DependencyPropertyChangedEventArgs(T oldValue, T newValue) { OldValue = oldValue; NewValue = newValue; }
        public T OldValue { get; }
        public T NewValue { get; }
    }

    /// <summary>Registers a dependency property with typed change and coerce callbacks.</summary>
    public static class DependencyPropertyHelper
    {
        public static DependencyProperty RegisterProperty<TOwner, TProperty>(string name, TProperty defaultValue,
            Action<TOwner, DependencyPropertyChangedEventArgs<TProperty>> changed,
            CoercePropertyValueCallback<TOwner, TProperty> coerce) where TOwner : DependencyObject
        {
            return DependencyProperty.Register(name, typeof(TProperty), typeof(TOwner), new PropertyMetadata(defaultValue,
                changed == null ? null : new PropertyChangedCallback((d, e) =>
                    changed((TOwner)d, new DependencyPropertyChangedEventArgs<TProperty>((TProperty)e.OldValue, (TProperty)e.NewValue))),
                coerce == null ? null : new CoerceValueCallback((d, v) => coerce((TOwner)d, (TProperty)v))));
        }
    }
}
