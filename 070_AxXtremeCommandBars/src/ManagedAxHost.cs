using System;
using System.ComponentModel;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Runtime.InteropServices.ComTypes;
using System.Windows.Forms;

namespace AxXtremeCommandBars
{
    /// <summary>
    /// Host of the control wrappers in place of System.Windows.Forms.AxHost, whose ActiveX hosting Mono does not
    /// implement (its CreateHandle throws). It creates the managed control that carries the wrapper's class id
    /// (a class with that Guid in the wrapper's assembly or one it references), shows it over the whole wrapper,
    /// and joins the wrapper's event sink to the control's connection point.
    /// </summary>
    public class ManagedAxHost : Control, ISupportInitialize
    {
        public delegate void AboutBoxDelegate();

        private readonly object instance;
        private AboutBoxDelegate aboutBox;

        protected ManagedAxHost(string clsid)
        {
            instance = CreateInstance(GetType().Assembly, new Guid(clsid));
            if (instance is Control control)
            {
                control.Dock = DockStyle.Fill;
                Controls.Add(control);
            }
            AttachInterfaces();
            CreateSink();
        }

        /// <summary>The saved state of the ActiveX control; the managed controls start from their defaults.</summary>
        [Browsable(false), DefaultValue(null)]
        public AxHost.State OcxState { get; set; }

        /// <summary>The caption goes to the hosted control as well.</summary>
        public override string Text
        {
            get => base.Text;
            set
            {
                base.Text = value;
                if (instance is Control control) control.Text = value;
            }
        }

        public object GetOcx() => instance;

        public void ShowAboutBox() => aboutBox?.Invoke();

        protected void SetAboutBoxDelegate(AboutBoxDelegate d) => aboutBox = d;

        protected virtual void AttachInterfaces() { }

        protected virtual void CreateSink() { }

        protected virtual void DetachSink() { }

        public void BeginInit() { }

        public void EndInit() { }

        protected override void Dispose(bool disposing)
        {
            if (disposing) DetachSink();
            base.Dispose(disposing);
        }

        private static object CreateInstance(Assembly wrapperAssembly, Guid clsid)
        {
            foreach (AssemblyName name in new[] { wrapperAssembly.GetName() }.Concat(wrapperAssembly.GetReferencedAssemblies()))
            {
                Type type = Assembly.Load(name).GetExportedTypes().FirstOrDefault(t =>
                    t.IsClass && !t.IsAbstract && !t.IsImport && t.IsDefined(typeof(GuidAttribute), false) && t.GUID == clsid);
                if (type != null) return Activator.CreateInstance(type);
            }
            return null;
        }

        /// <summary>An event sink advised at the control's connection point for the event interface.</summary>
        public class ConnectionPointCookie
        {
            private readonly IConnectionPoint connectionPoint;
            private readonly int cookie;

            public ConnectionPointCookie(object source, object sink, Type eventInterface)
            {
                Guid iid = eventInterface.GUID;
                ((IConnectionPointContainer)source).FindConnectionPoint(ref iid, out connectionPoint);
                connectionPoint.Advise(sink, out cookie);
            }

            public void Disconnect() => connectionPoint.Unadvise(cookie);
        }
    }
}
