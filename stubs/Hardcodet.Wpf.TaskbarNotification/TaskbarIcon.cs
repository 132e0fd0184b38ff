// Stands in for Hardcodet NotifyIcon's TaskbarIcon (a WPF notification-area icon). There is no
// notification area here: the element itself takes the double-click and the context menu, and a
// custom balloon opens as a popup that closes after its timeout.
using System;
using System.Windows;
using System.Windows.Controls.Primitives;
using System.Windows.Input;
using System.Windows.Markup;
using System.Windows.Threading;

[assembly: XmlnsDefinition("http://www.hardcodet.net/taskbar", "Hardcodet.Wpf.TaskbarNotification")]

namespace Hardcodet.Wpf.TaskbarNotification
{
    public class TaskbarIcon : FrameworkElement, IDisposable
    {
        public static readonly DependencyProperty DoubleClickCommandProperty =
            DependencyProperty.Register("DoubleClickCommand", typeof(ICommand), typeof(TaskbarIcon));

        private Popup balloon;
        private DispatcherTimer balloonTimer;

        public ICommand DoubleClickCommand
        {
            get { return (ICommand)GetValue(DoubleClickCommandProperty); }
            set { SetValue(DoubleClickCommandProperty, value); }
        }

        public bool IsDisposed { get; private set; }

        protected override void OnMouseLeftButtonDown(MouseButtonEventArgs e)
        {
            base.OnMouseLeftButtonDown(e);
            ICommand command = DoubleClickCommand;
            if (e.ClickCount == 2 && command != null && command.CanExecute(null))
                command.Execute(null);
        }

        /// <summary>Shows the element as a balloon; a later balloon replaces it. A null timeout keeps it open.</summary>
        public void ShowCustomBalloon(UIElement balloon, PopupAnimation animation, int? timeout)
        {
            if (IsDisposed) return;
            CloseBalloon();
            this.balloon = new Popup { Child = balloon, PopupAnimation = animation, AllowsTransparency = true, Placement = PlacementMode.Mouse, StaysOpen = true };
            this.balloon.IsOpen = true;
            if (timeout.HasValue)
            {
                balloonTimer = new DispatcherTimer { Interval = TimeSpan.FromMilliseconds(timeout.Value) };
                balloonTimer.Tick += (s, e) => CloseBalloon();
                balloonTimer.Start();
            }
        }

        public void CloseBalloon()
        {
            if (balloonTimer != null) { balloonTimer.Stop(); balloonTimer = null; }
            if (balloon != null) { balloon.IsOpen = false; balloon.Child = null; balloon = null; }
        }

        public void Dispose()
        {
            CloseBalloon();
            IsDisposed = true;
        }
    }
}
