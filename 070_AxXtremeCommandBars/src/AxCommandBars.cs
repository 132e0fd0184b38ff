using System;
using System.ComponentModel;

using XtremeCommandBars;

namespace AxXtremeCommandBars
{
    // Wrapper class for the command bars control
    [DefaultEvent("Execute"), System.Windows.Forms.AxHost.ClsidAttribute("{6d6b13a0-de4a-4d70-9c6f-3a2b9c27eb96}"), DesignTimeVisible(true)]
    public class AxCommandBars : ManagedAxHost
    {
        private XtremeCommandBars.CommandBars ocx;

        private AxCommandBarsEventMulticaster eventMulticaster;

        private ConnectionPointCookie cookie;

        /// <summary>
        /// Occurs when the user runs a control: a click or a key binding.
        /// </summary>
        public event _DCommandBarsEvents_ExecuteEventHandler Execute;

        /// <summary>
        /// Occurs when a control becomes the selected one.
        /// </summary>
        public event _DCommandBarsEvents_ControlSelectedEventHandler ControlSelected;

        public AxCommandBars()
            : base("6d6b13a0-de4a-4d70-9c6f-3a2b9c27eb96")
        {
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.CommandBar ActiveMenuBar => ocx.ActiveMenuBar;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.CommandBarActions Actions => ocx.Actions;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.KeyBindings KeyBindings => ocx.KeyBindings;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.CommandBarsOptions Options => ocx.Options;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.PaintManager PaintManager => ocx.PaintManager;

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.TabWorkspace TabWorkspace => ocx.TabWorkspace;

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.XTPVisualTheme VisualTheme
        {
            get => ocx.VisualTheme;
            set => ocx.VisualTheme = value;
        }

        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual XtremeCommandBars.ImageManagerIcons Icons
        {
            get => ocx.Icons;
            set => ocx.Icons = value;
        }

        public virtual XtremeCommandBars.CommandBar Item(int index) => ocx.Item(index);

        public virtual XtremeCommandBars.RibbonBar AddRibbonBar(string name) => ocx.AddRibbonBar(name);

        public virtual void AttachToWindow(int hwnd) => ocx.AttachToWindow(hwnd);

        public virtual XtremeCommandBars.CommandBar CreateCommandBar(string className) => ocx.CreateCommandBar(className);

        public virtual void DeleteAll() => ocx.DeleteAll();

        public virtual void EnableActions() => ocx.EnableActions();

        public virtual XtremeCommandBars.CommandBarControl FindControl(object type = null, object id = null, object visible = null, object recursive = null) =>
            ocx.FindControl(type, id, visible, recursive);

        public virtual void RecalcLayout() => ocx.RecalcLayout();

        protected override void CreateSink()
        {
            // A failure leaves Execute and ControlSelected unraised.
            try
            {
                eventMulticaster = new AxCommandBarsEventMulticaster(this);
                cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(XtremeCommandBars._DCommandBarsEvents));
            }
            catch (System.Exception)
            {
            }
        }

        protected override void DetachSink()
        {
            try
            {
                cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }

        protected override void AttachInterfaces()
        {
            try
            {
                ocx = (XtremeCommandBars.CommandBars)GetOcx();
            }
            catch (System.Exception)
            {
            }
        }

        internal void RaiseOnExecute(object sender, _DCommandBarsEvents_ExecuteEvent e)
        {
            if (Execute != null) Execute(sender, e);
        }

        internal void RaiseOnControlSelected(object sender, _DCommandBarsEvents_ControlSelectedEvent e)
        {
            if (ControlSelected != null) ControlSelected(sender, e);
        }
    }
}
