using System;
using System.ComponentModel;

namespace AxXtremeCommandBars
{
    // Wrapper class for the backstage button control
    [DefaultEvent("ClickEvent"), System.Windows.Forms.AxHost.ClsidAttribute("{33ea0ccd-09ed-4960-be8b-0a130005d259}"), DesignTimeVisible(true)]
    public class AxBackstageButton : ManagedAxHost
    {
        private XtremeCommandBars.BackstageButton ocx;

        private AxBackstageButtonEventMulticaster eventMulticaster;

        private ConnectionPointCookie cookie;

        public event EventHandler ClickEvent;
        public event _DBackstageButtonEvents_MouseDownEventHandler MouseDownEvent;
        public event _DBackstageButtonEvents_MouseMoveEventHandler MouseMoveEvent;
        public event _DBackstageButtonEvents_MouseUpEventHandler MouseUpEvent;
        public event _DBackstageButtonEvents_KeyDownEventHandler KeyDownEvent;
        public event _DBackstageButtonEvents_KeyPressEventHandler KeyPressEvent;
        public event _DBackstageButtonEvents_KeyUpEventHandler KeyUpEvent;
        public event EventHandler DropDown;
        public event _DBackstageButtonEvents_OLEDragOverEventHandler OLEDragOver;
        public event _DBackstageButtonEvents_OLEDragDropEventHandler OLEDragDrop;

        public AxBackstageButton()
            : base("33ea0ccd-09ed-4960-be8b-0a130005d259")
        {
        }

        protected override void CreateSink()
        {
            // A failure leaves the events unraised.
            try
            {
                eventMulticaster = new AxBackstageButtonEventMulticaster(this);
                cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(XtremeCommandBars._DBackstageButtonEvents));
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
                ocx = (XtremeCommandBars.BackstageButton)GetOcx();
            }
            catch (System.Exception)
            {
            }
        }

        internal void RaiseOnClickEvent(object sender, EventArgs e) { if (ClickEvent != null) ClickEvent(sender, e); }

        internal void RaiseOnMouseDownEvent(object sender, _DBackstageButtonEvents_MouseDownEvent e) { if (MouseDownEvent != null) MouseDownEvent(sender, e); }

        internal void RaiseOnMouseMoveEvent(object sender, _DBackstageButtonEvents_MouseMoveEvent e) { if (MouseMoveEvent != null) MouseMoveEvent(sender, e); }

        internal void RaiseOnMouseUpEvent(object sender, _DBackstageButtonEvents_MouseUpEvent e) { if (MouseUpEvent != null) MouseUpEvent(sender, e); }

        internal void RaiseOnKeyDownEvent(object sender, _DBackstageButtonEvents_KeyDownEvent e) { if (KeyDownEvent != null) KeyDownEvent(sender, e); }

        internal void RaiseOnKeyPressEvent(object sender, _DBackstageButtonEvents_KeyPressEvent e) { if (KeyPressEvent != null) KeyPressEvent(sender, e); }

        internal void RaiseOnKeyUpEvent(object sender, _DBackstageButtonEvents_KeyUpEvent e) { if (KeyUpEvent != null) KeyUpEvent(sender, e); }

        internal void RaiseOnDropDown(object sender, EventArgs e) { if (DropDown != null) DropDown(sender, e); }

        internal void RaiseOnOLEDragOver(object sender, _DBackstageButtonEvents_OLEDragOverEvent e) { if (OLEDragOver != null) OLEDragOver(sender, e); }

        internal void RaiseOnOLEDragDrop(object sender, _DBackstageButtonEvents_OLEDragDropEvent e) { if (OLEDragDrop != null) OLEDragDrop(sender, e); }
    }
}
