// Stands in for the Visual Studio Tools for Office add-in library: the add-in base class that the
// runtime starts (Startup/Shutdown), the host's factory, and custom task panes shown in a plain
// form of their own.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using Microsoft.Office.Core;
using Microsoft.VisualStudio.Tools.Applications.Runtime;

namespace Microsoft.Office.Tools
{
    /// <summary>The host's factory: creates task-pane collections and the ribbon factory, and hands out host objects.</summary>
    public interface Factory
    {
        CustomTaskPaneCollection CreateCustomTaskPaneCollection(object host, object hostContext, string primaryCookie, string identifier, object containerComponent);
        Ribbon.RibbonFactory GetRibbonFactory();
        object GetHostObject(Type type, string cookie);
    }

    /// <summary>Cached data of a document; an add-in has none.</summary>
    public interface ICachedDataProvider
    {
        bool IsCacheInitialized { get; }
        void FillCachedData(object host);
        void StartCaching(object host, string memberName);
        void StopCaching(object host, string memberName);
        bool IsCached(object host, string memberName);
        bool NeedsFill(object host, string memberName);
    }

    public abstract class AddInBase : IEntryPoint, IDisposable
    {
        private readonly Factory _factory;

        protected AddInBase(Factory factory, IServiceProvider serviceProvider, string primaryCookie, string identifier)
        {
            _factory = factory;
            HostContext = serviceProvider;
        }

        protected IServiceProvider HostContext { get; private set; }
        protected ICachedDataProvider DataHost => null;

        public event EventHandler Startup;
        public event EventHandler Shutdown;

        protected T GetHostItem<T>(Type type, string cookie) => (T)_factory.GetHostObject(type, cookie);

        protected virtual void Initialize() { }
        protected virtual void InitializeDataBindings() { }
        protected virtual void FinishInitialization() { }
        protected virtual void OnStartup() => Startup?.Invoke(this, EventArgs.Empty);
        protected virtual void OnShutdown() => Shutdown?.Invoke(this, EventArgs.Empty);
        public void BeginInit() { }
        public void EndInit() { }
        public virtual void Dispose() { }

        void IEntryPoint.Initialize(IServiceProvider hostContext) { if (hostContext != null) HostContext = hostContext; Initialize(); }
        void IEntryPoint.InitializeDataBindings() => InitializeDataBindings();

        /// <summary>Starts the add-in, then loads the ribbons it made, as Office does once the add-in is up.</summary>
        void IEntryPoint.FinishInitialization()
        {
            FinishInitialization();
            foreach (var r in _factory.GetRibbonFactory().Ribbons) r.RaiseLoad();
        }

        void IEntryPoint.OnShutdown() => OnShutdown();
    }

    public class CustomTaskPane : IDisposable
    {
        private Form _frame;
        private bool _visible;

        internal CustomTaskPane(UserControl control, string title, object window)
        {
            Control = control; Title = title; Window = window;
        }

        public UserControl Control { get; }
        public string Title { get; }
        public object Window { get; }
        public int Width { get; set; } = 300;
        public int Height { get; set; } = 600;
        public MsoCTPDockPosition DockPosition { get; set; } = MsoCTPDockPosition.msoCTPDockPositionRight;
        public event EventHandler VisibleChanged;
        public event EventHandler DockPositionChanged;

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
                        Control.Dock = DockStyle.Fill;
                        _frame.Controls.Add(Control);
                        _frame.FormClosing += (s, e) => { e.Cancel = true; Visible = false; };
                    }
                    _frame.Show();
                }
                else _frame?.Hide();
                VisibleChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public void Dispose() { _frame?.Dispose(); _frame = null; }
    }

    public class CustomTaskPaneCollection : IEnumerable<CustomTaskPane>, IDisposable
    {
        private readonly List<CustomTaskPane> _list = new List<CustomTaskPane>();
        public int Count => _list.Count;
        public CustomTaskPane this[int index] => _list[index];

        public CustomTaskPane Add(UserControl control, string title) => Add(control, title, null);

        public CustomTaskPane Add(UserControl control, string title, object window)
        {
            var p = new CustomTaskPane(control, title, window);
            _list.Add(p);
            return p;
        }

        public bool Remove(CustomTaskPane customTaskPane) { customTaskPane.Dispose(); return _list.Remove(customTaskPane); }
        public void RemoveAt(int index) => Remove(_list[index]);
        public void BeginInit() { }
        public void EndInit() { }
        public void Dispose() { foreach (var p in _list) p.Dispose(); _list.Clear(); }
        public IEnumerator<CustomTaskPane> GetEnumerator() => _list.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => _list.GetEnumerator();
    }
}
