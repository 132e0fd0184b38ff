// Stands in for Excel-DNA's ribbon and task-pane support: the ribbon base class, the control
// passed to ribbon callbacks, and custom task panes that host a WinForms control.
using System;
using System.Windows.Forms;

namespace ExcelDna.Integration.CustomUI
{
    public interface IRibbonControl
    {
        string Id { get; }
        string Tag { get; }
        object Context { get; }
    }

    public interface IRibbonUI
    {
        void Invalidate();
        void InvalidateControl(string ControlID);
    }

    /// <summary>A ribbon add-in class; the host calls its callbacks by name.</summary>
    public class ExcelRibbon
    {
        public virtual string GetCustomUI(string RibbonID) => null;
        public virtual object LoadImage(string imageId) => null;
    }

    public enum MsoCTPDockPosition
    {
        msoCTPDockPositionLeft = 0, msoCTPDockPositionTop = 1, msoCTPDockPositionRight = 2,
        msoCTPDockPositionBottom = 3, msoCTPDockPositionFloating = 4
    }

    public delegate void CustomTaskPaneEventHandler(CustomTaskPane CustomTaskPaneInst);

    /// <summary>A task pane holding one control of the given type; shown in a plain form of its own.</summary>
    public class CustomTaskPane
    {
        private Form _frame;
        private bool _visible;

        internal CustomTaskPane(Control content, string title, object window)
        {
            ContentControl = content; Title = title; Window = window;
        }

        public object ContentControl { get; }
        public string Title { get; }
        public object Window { get; }
        public int Width { get; set; } = 300;
        public int Height { get; set; } = 600;
        public MsoCTPDockPosition DockPosition { get; set; } = MsoCTPDockPosition.msoCTPDockPositionRight;

        public bool Visible
        {
            get => _visible;
            set
            {
                if (_visible == value) return;
                _visible = value;
                if (value)
                {
                    if (_frame == null)
                    {
                        _frame = new Form { Text = Title, Width = Width, Height = Height, ShowInTaskbar = false };
                        var c = (Control)ContentControl;
                        c.Dock = DockStyle.Fill;
                        _frame.Controls.Add(c);
                        _frame.FormClosing += (s, e) => { e.Cancel = true; Visible = false; };
                    }
                    _frame.Show();
                }
                else _frame?.Hide();
                VisibleStateChange?.Invoke(this);
            }
        }

        public event CustomTaskPaneEventHandler VisibleStateChange;
        public event CustomTaskPaneEventHandler DockPositionStateChange;

        public void Delete()
        {
            _frame?.Dispose();
            _frame = null;
            _visible = false;
        }
    }

    public static class CustomTaskPaneFactory
    {
        public static CustomTaskPane CreateCustomTaskPane(Type userControlType, string title, object parent = null) =>
            new CustomTaskPane((Control)Activator.CreateInstance(userControlType), title, parent);

        public static CustomTaskPane CreateCustomTaskPane(Control userControl, string title, object parent = null) =>
            new CustomTaskPane(userControl, title, parent);
    }
}
