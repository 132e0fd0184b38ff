// Stands in for the custom build of the Blacklight WPF controls: a tile with a header and content
// that reports left and right clicks, and a host that lines such tiles up and removes them.
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;

namespace Blacklight.Wpf.Controls
{
    public class DragDockPanel : HeaderedContentControl
    {
        public event MouseButtonEventHandler Click;
        public event MouseButtonEventHandler RightClick;

        protected override void OnMouseLeftButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonUp(e);
            Click?.Invoke(this, e);
        }

        protected override void OnMouseRightButtonUp(MouseButtonEventArgs e)
        {
            base.OnMouseRightButtonUp(e);
            RightClick?.Invoke(this, e);
        }
    }

    /// <summary>Lines its tiles up from the left, in the order they were added.</summary>
    public class DragDockPanelHostCustom : DockPanel
    {
        public DragDockPanelHostCustom() { LastChildFill = false; }

        public void AddPanel(DragDockPanel panel, double left, double top)
        {
            SetDock(panel, Dock.Left);
            Children.Add(panel);
        }

        public void RemovePanel(DragDockPanel panel) => Children.Remove(panel);
    }
}
