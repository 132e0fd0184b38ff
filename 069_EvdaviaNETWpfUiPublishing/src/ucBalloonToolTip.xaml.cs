/*
 * A tooltip window that appears next to a screen point after a 650 ms delay, then fades and slides
 * into place, and fades out after the cursor leaves. Position finds the monitor work area around
 * the point and chooses which side of the control the balloon goes on. It rewrites _point into the
 * window's top-left and styles the arrow, and animate then slides the window there. Closing is
 * deferred: OnClosing cancels any close not started by hideAnim_Completed and starts closeTimer,
 * which mouse movement stops through ResetTimer. When closeTimer fires, the window fades and then
 * really closes.
 */
using System;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using System.Windows.Media;
using System.Windows.Media.Animation;
using System.Runtime.InteropServices;
using System.Windows.Threading;

namespace Evdavia.NET.WpfUi.Publishing
{
    public partial class ucBalloonToolTip : Window
    {
        /// <summary>
        /// Which side of the balloon carries the arrow; it starts as Left, the enum's zero value,
        /// and only the positioning branches and helpers that set it change it.
        /// </summary>
        private Location ArrowLocation;
        private IEasingFunction EasingFunction = new QuarticEase();
        /// <summary>
        /// Starts as the requested point and is rewritten by Position into the window's final Left
        /// and Top.
        /// </summary>
        private Point _point;
        /// <summary>
        /// Control size is captured once at construction from ActualWidth and ActualHeight, so
        /// later resizing of the control does not affect placement.
        /// </summary>
        private double _controlWidth;
        private double _controlHeight;
        private System.Windows.FrameworkElement _control;
        //The time the cursor must be still to display the tooltip
        private TimeSpan _showDelay = TimeSpan.FromMilliseconds(650);
        /// <summary>
        /// Set false when the delayed show succeeds and true when the delayed close starts fading.
        /// </summary>
        public bool IsClosed = false;
        /// <summary>
        /// Shared by the fade-in, the slide and both fade-outs.
        /// </summary>
        private Duration AnimationDuration = new Duration(TimeSpan.FromMilliseconds(400));

        public ucBalloonToolTip(Point point, System.Windows.FrameworkElement control)
        {
            InitializeComponent();
            _point = point;
            _controlWidth = control.ActualWidth;
            _controlHeight = control.ActualHeight;
            _control = control;

            // One-shot show timer: it is a local and timer_Tick stops it, so it calls Show at most
            // once.
            DispatcherTimer timer = new DispatcherTimer();
            timer.Interval = _showDelay;
            timer.Tick += timer_Tick;
            timer.Start();
        }

        DispatcherTimer closeTimer;

        void timer_Tick(object sender, EventArgs e)
        {
            // Skips showing while a deferred close is counting down, for example when Close was
            // called during the show delay; exceptions from Show are swallowed.
            if (closeTimer == null || !closeTimer.IsEnabled)
            {
                try
                {
                    this.Show();
                    this.IsClosed = false;
                }
                catch
                { }
            }

            (sender as DispatcherTimer).Stop();
        }

        private void Window_Loaded(object sender, RoutedEventArgs e)
        {
            this.Position();
            // Fades opacity up to 1 with the quartic ease, and HoldEnd keeps it at 1 after the 400
            // ms run.
            DoubleAnimation animation = new DoubleAnimation(1.00, AnimationDuration, FillBehavior.HoldEnd);
            animation.EasingFunction = EasingFunction;
            this.BeginAnimation(OpacityProperty, animation);
        }

        private void Position()
        {
            // A zero-size rectangle at the point lets MonitorFromRect pick the monitor that
            // contains it, or the nearest one.
            Evdavia.NET.WpfUi.Publishing.NativeMethods.RECT rect;
            rect = new NativeMethods.RECT();
            rect.left = (int)_point.X;
            rect.right = (int)_point.X;
            rect.top = (int)_point.Y;
            rect.bottom = (int)_point.Y;
            IntPtr ToolTipMonitorHandle = NativeMethods.MonitorFromRect(ref rect, 2);//2 = MONITOR_DEFAULTTONEAREST
            // When no monitor handle comes back, the window is neither moved nor animated.
            if (ToolTipMonitorHandle != IntPtr.Zero)
            {
                NativeMethods.MONITORINFOEX monitor = new NativeMethods.MONITORINFOEX();
                NativeMethods.GetMonitorInfo(new HandleRef(null, ToolTipMonitorHandle), monitor);
                // rcWork is the monitor's work area, and the two values below are its bottom and
                // right edges as absolute screen coordinates (height plus top, width plus left).
                NativeMethods.RECT r = monitor.rcWork;
                double scrHieght = (r.Height + r.top);
                double scrWidth = (r.Width + r.left);

                //See if Left of control has space for tip
                if (_point.X + this.Width < scrWidth)
                { //If it does, we always show the tip on left so lets see if arrow should be top, bottom, or middle left
                    // The balloon fits to the right of the point here, so unless a helper changes
                    // ArrowLocation it keeps Left and its left edge stays at the point's X.
                    if (_point.Y > scrHieght - 15)
                    {//too close to bottom of screen, show above.
                        positionBottomLeftBottom(scrWidth);
                    }
                    else
                    {
                        if (_point.Y < this.Height / 2)
                        {//too close to top of screen to show in middle
                            if (_point.Y < 15)
                            {//too close to top of screen to show in middle, show above.
                                positionTopLeftTop();
                            }
                            else
                            {//too close to top of screen to show in middle, show in middle anyway
                                // Example: Height 100 and Y 30 give diff -20; the window is pinned
                                // to Y 0 and the arrow moves up 20 from centre, so it sits 30
                                // down, level with the point.
                                double diff = _point.Y - this.Height / 2;
                                arrow.Margin = new Thickness(-8, diff, 0, -diff);
                                _point.Y = 0;
                            }
                        }
                        else
                        {//arrow should be middle
                            // Centres the window vertically on the point. Example: work-area
                            // bottom 1040, Height 100 and Y 1010 give 960, which is past the 940
                            // limit, so diff 20 clamps Y to 940 and moves the arrow down 20 to
                            // stay level with 1010.
                            _point.Y -= this.Height / 2;
                            if (_point.Y > scrHieght - this.Height)
                            {//too close to bottom of screen to show in middle
                                double diff = _point.Y - (scrHieght - this.Height);
                                _point.Y = scrHieght - this.Height;
                                arrow.Margin = new Thickness(-8, diff, 0, -diff);
                            }
                        }
                    }
                }
                else
                {
                    // No room to the right of the point, so this checks whether the balloon plus
                    // the control's height fits below the point.
                    if (_point.Y < scrHieght - this.Height - _controlHeight)
                    {// enough room on bottom to show
                        if (_point.Y < 15)
                        {//too close to top of screen to show in middle, show above.
                            positionTopRight(scrWidth);
                        }
                        else
                        {
                            // Room to the left of the control: the balloon goes there with its
                            // arrow on the right, pointing back at the point.
                            if (_point.X - _controlWidth - this.Width > 0)
                            { //right side of control
                                ArrowLocation = Location.Right;
                                // Moves the window left by its own width plus the control width;
                                // the wider right grid margin leaves space for the arrow, which is
                                // right-aligned and mirrored by the -1 horizontal scale.
                                _point.X -= (this.Width + _controlWidth);
                                grid.Margin = new Thickness(5, 5, 15, 5);
                                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                                arrow.RenderTransform = new System.Windows.Media.ScaleTransform(-1, 1);
                                // Same vertical rule as the left-arrow case: near the top the
                                // window pins to Y 0 and the arrow shifts by diff, otherwise the
                                // window is centred on the point.
                                if (_point.Y < this.Height / 2)
                                {//too close to top of screen to show in middle
                                    double diff = _point.Y - this.Height / 2;
                                    arrow.Margin = new Thickness(0, diff, -8, -diff);
                                    _point.Y = 0;
                                }
                                else
                                {
                                    arrow.Margin = new Thickness(0, 0, -8, 0);
                                    _point.Y -= this.Height / 2;
                                }
                            }
                            else
                            {//top of control
                                positionTopLeftTop();
                            }
                        }
                    }
                    else
                    { //not enough room on bottom to show
                        if (_point.Y > scrHieght - 15)
                        {//too close to bottom of screen to show, show above.
                            positionBottomRight(scrWidth);
                        }
                        else
                        {
                            if (_point.X - _controlWidth - this.Width > 0)
                            { //right side of control
                                ArrowLocation = Location.Right;
                                _point.X -= (this.Width + _controlWidth);
                                // Centres on the point first, then clamps to the work area's
                                // bottom and moves the arrow down by the clamped amount, as in the
                                // left-arrow case.
                                _point.Y -= this.Height / 2;
                                grid.Margin = new Thickness(5, 5, 15, 5);
                                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                                arrow.RenderTransform = new System.Windows.Media.ScaleTransform(-1, 1);
                                if (_point.Y > scrHieght - this.Height)
                                {//too close to bottom of screen to show in middle
                                    double diff = _point.Y - (scrHieght - this.Height);
                                    _point.Y = scrHieght - this.Height;
                                    arrow.Margin = new Thickness(0, diff, -8, -diff);
                                }
                                else
                                {
                                    arrow.Margin = new Thickness(0, 0, -8, 0);
                                }
                            }
                            else
                            {//bottom of control
                                positionBottomLeftBottom(scrWidth);
                            }
                        }
                    }
                }
                // Runs after every branch, once _point holds the final top-left.
                animate();
            }
        }

        private void positionBottomLeftBottom(double scrWidth)
        {
            if (_point.Y - _controlHeight - ActualHeight > 0)
            { //enough room to show above control
                ArrowLocation = Location.Bottom;
                arrow.RenderTransform = new System.Windows.Media.RotateTransform(-90);
                arrow.VerticalAlignment = System.Windows.VerticalAlignment.Bottom;
                grid.Margin = new Thickness(5, 5, 5, 15);
                // Example: Y 500, control height 40 and ActualHeight 120 give Y 365, so the
                // window's bottom lands at 485, half the control height minus 5 above the point.
                _point.Y -= (_controlHeight / 2 - 5 + ActualHeight);
                // Centring would push the window past X 0, so instead the window pins to X 0 and
                // the arrow is left-aligned under the control's horizontal centre, found with
                // PointToScreen, with a minimum inset of 5.
                if (_point.X < this.Width / 2 + _controlWidth / 2)
                {//too close to left of screen to show in middle
                    arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Left;
                    double pointX = _controlWidth / 2;
                    pointX = _control.PointToScreen(new Point(pointX, 0)).X;
                    if (pointX < 10) { arrow.Margin = new Thickness(5, 0, 0, -12.85); }
                    else { arrow.Margin = new Thickness(pointX - 5, 0, 0, -12.85); }

                    _point.X = 0;
                }
                else
                {
                    arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Center;
                    arrow.Margin = new Thickness(0, 0, 0, -12.85);
                    // Shifts left by half the window and half the control, which centres the
                    // window on X minus half the control width.
                    _point.X -= (this.Width / 2 + _controlWidth / 2);
                }
            }
            else
            { //no room above either, show behind
                // No room above either: the arrow is hidden and the window sits flush with the
                // work area's right edge, centred vertically on the point. ArrowLocation still
                // holds Left because no branch that reaches here sets it, so the window slides in
                // horizontally.
                arrow.Visibility = System.Windows.Visibility.Hidden;
                _point.X = scrWidth - this.Width;
                _point.Y -= (this.Height / 2);
            }
        }

        /// <summary>
        /// Bottom-arrow placement: the window is first centred above the control. If it then runs
        /// past the right edge, it is pinned flush right and the arrow is right-aligned under the
        /// control's centre, at least 5 in from the edge.
        /// </summary>
        private void positionBottomRight(double scrWidth)
        {
            ArrowLocation = Location.Bottom;
            arrow.RenderTransform = new System.Windows.Media.RotateTransform(-90);
            arrow.VerticalAlignment = System.Windows.VerticalAlignment.Bottom;
            grid.Margin = new Thickness(5, 5, 5, 15);
            _point.Y -= (_controlHeight / 2 - 5 + ActualHeight);
            _point.X -= (this.Width / 2 + _controlWidth / 2);

            if (_point.X + this.Width > scrWidth)
            {//too close to right of screen to show in middle
                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                double pointX = _controlWidth / 2;
                pointX = _control.PointToScreen(new Point(pointX, 0)).X;
                // Example: scrWidth 1920 and a control centre at 1800 give a right margin of 115,
                // so the arrow's right side is at 1805, 5 past the centre.
                if (pointX > scrWidth - 10) { arrow.Margin = new Thickness(0, 0, 5, -12.85); }
                else { arrow.Margin = new Thickness(0, 0, scrWidth - (pointX + 5), -12.85); }

                _point.X = scrWidth - this.Width;
            }
            else
            {
                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Center;
                arrow.Margin = new Thickness(0, 0, 0, -12.85);
            }
        }

        /// <summary>
        /// Top-arrow placement below the control: Y moves down by half the control height, and the
        /// horizontal rule matches positionBottomLeftBottom, pinning to X 0 near the left edge.
        /// </summary>
        private void positionTopLeftTop()
        {
            ArrowLocation = Location.Top;
            arrow.RenderTransform = new System.Windows.Media.RotateTransform(90);
            arrow.VerticalAlignment = System.Windows.VerticalAlignment.Top;
            grid.Margin = new Thickness(5, 15, 5, 5);
            _point.Y += _controlHeight / 2;
            if (_point.X < this.Width / 2 + _controlWidth / 2)
            {//too close to left of screen to show in middle
                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Left;
                double pointX = _controlWidth / 2;
                pointX = _control.PointToScreen(new Point(pointX, 0)).X;
                if (pointX < 10) { arrow.Margin = new Thickness(5, -12, 0, 0); }
                else { arrow.Margin = new Thickness(pointX - 5, -12, 0, 0); }

                _point.X = 0;
            }
            else
            {
                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Center;
                arrow.Margin = new Thickness(0, -12, 0, 0);
                _point.X -= (this.Width / 2 + _controlWidth / 2);
            }
        }

        /// <summary>
        /// Top-arrow placement below the control that clamps at the right edge instead, using the
        /// same horizontal rule as positionBottomRight.
        /// </summary>
        private void positionTopRight(double scrWidth)
        {
            ArrowLocation = Location.Top;
            arrow.RenderTransform = new System.Windows.Media.RotateTransform(90);
            arrow.VerticalAlignment = System.Windows.VerticalAlignment.Top;
            grid.Margin = new Thickness(5, 15, 5, 5);
            _point.Y += _controlHeight / 2;
            _point.X -= (this.Width / 2 + _controlWidth / 2);
            if (_point.X + this.Width > scrWidth)
            {//too close to right of screen to show in middle
                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Right;
                double pointX = _controlWidth / 2;
                pointX = _control.PointToScreen(new Point(pointX, 0)).X;
                if (pointX > scrWidth - 10) { arrow.Margin = new Thickness(0, -12, 5, 0); }
                else { arrow.Margin = new Thickness(0, -12, scrWidth - (pointX + 5), 0); }

                _point.X = scrWidth - this.Width;
            }
            else
            {
                arrow.HorizontalAlignment = System.Windows.HorizontalAlignment.Center;
                arrow.Margin = new Thickness(0, -12, 0, 0);
            }
        }

        enum Location
        {
            Left,
            Top,
            Right,
            Bottom
        }

        private void animate()
        {
            // The 0 target is overwritten in each case, and the default HoldEnd keeps the window
            // at To once the 400 ms slide ends.
            DoubleAnimation animation = new DoubleAnimation(0, AnimationDuration);
            animation.EasingFunction = EasingFunction;
            switch (this.ArrowLocation)
            {
                // Only one axis is animated and the other is set directly: Left and Top start 50
                // before the target, Right and Bottom start 30 past it.
                case Location.Left:
                    this.Top = _point.Y;
                    animation.From = _point.X - 50;
                    animation.To = _point.X;
                    BeginAnimation(LeftProperty, animation);
                    break;
                case Location.Top:
                    this.Left = _point.X;
                    animation.From = _point.Y - 50;
                    animation.To = _point.Y;
                    BeginAnimation(TopProperty, animation);
                    break;
                case Location.Right:
                    this.Top = _point.Y;
                    animation.From = _point.X+30;
                    animation.To = _point.X;
                    BeginAnimation(LeftProperty, animation);
                    break;
                case Location.Bottom:
                    this.Left = _point.X;
                    animation.From = _point.Y + 30;
                    animation.To = _point.Y;
                    BeginAnimation(TopProperty, animation);
                    break;
                default:
                    break;
            }
        }

        protected override void OnMouseMove(System.Windows.Input.MouseEventArgs e)
        {
            base.OnMouseMove(e);
            // Moving over the balloon cancels a pending close started by OnMouseLeave.
            this.ResetTimer();
        }

        protected override void OnMouseLeave(System.Windows.Input.MouseEventArgs e)
        {
            base.OnMouseLeave(e);

            // Close does not take effect at once: OnClosing cancels it and starts the delayed
            // fade-out.
            this.Close();
        }

        /// <summary>
        /// Set only by hideAnim_Completed, after which OnClosing lets the close go through.
        /// </summary>
        private bool _closedByFunction = false;
        //Because we aren't using the window elements we can't close with ALT-F4
        //in case we accidentially got open, we want to make sure we can close with ALT-F4
        protected override void OnClosing(System.ComponentModel.CancelEventArgs e)
        {
            base.OnClosing(e);
            if (!_closedByFunction)
            {
                // Each cancelled close creates a new closeTimer with the same 650 ms delay, and
                // ResetTimer stops it if the cursor moves over the window first.
                e.Cancel = true;
                this.closeTimer = new DispatcherTimer();
                this.closeTimer.Interval = _showDelay;
                this.closeTimer.Tick += closeTimer_Tick;
                this.closeTimer.Start();
            }
        }

        void closeTimer_Tick(object sender, EventArgs e)
        {
            (sender as DispatcherTimer).Stop();
            this.IsClosed = true;
            // FillBehavior.Stop releases the opacity once the fade completes, and the Completed
            // handler then performs the real close.
            DoubleAnimation animHide = new DoubleAnimation(0, AnimationDuration, FillBehavior.Stop);
            animHide.EasingFunction = EasingFunction;
            animHide.Completed += hideAnim_Completed;
            this.BeginAnimation(Window.OpacityProperty, animHide);
        }

        private void hideAnim_Completed(object sender, EventArgs e)
        {
            // Setting the flag before Close is what stops OnClosing from cancelling again; in the
            // reverse order the close would restart the delay.
            this._closedByFunction = true;
            this.Close();
        }
        
        /// <summary>
        /// Public so the owner can also cancel a pending delayed close; it does nothing before the
        /// first close attempt.
        /// </summary>
        public void ResetTimer()
        {
            //The cursor moved so we reset the close timer
            if (this.closeTimer != null)
            {
                this.closeTimer.Stop();
            }
        }

        /// <summary>
        /// Skips the 650 ms delay and fades out at once, then closes for real through
        /// hideAnim_Completed.
        /// </summary>
        public void FastClose()
        {
            DoubleAnimation animHide = new DoubleAnimation(0, AnimationDuration, FillBehavior.Stop);
            animHide.EasingFunction = EasingFunction;
            animHide.Completed += hideAnim_Completed;
            this.BeginAnimation(Window.OpacityProperty, animHide);
        }
    }
}
