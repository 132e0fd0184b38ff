using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace prjBelraTorGIF {
    /// <summary>
    /// The control's coclass interface: its properties and methods, and its events as .NET events.
    /// </summary>
    [ComImport]
    [Guid("0C99F8F9-9806-4B82-9BD5-93F87965A78E")]
    [CoClass(typeof(BelraTorGIFClass))]
    public interface BelraTorGIF : _BelraTorGIF, __BelraTorGIF_Event
    {
    }

    /// <summary>
    /// The events of __BelraTorGIF as .NET events; __BelraTorGIF_EventProvider joins a handler to the
    /// control's connection point when it is added.
    /// </summary>
    [ComVisible(false)]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ComEventInterface(typeof(__BelraTorGIF), typeof(__BelraTorGIF_EventProvider))]
    public interface __BelraTorGIF_Event
    {
        event __BelraTorGIF_ClickEventHandler Click;
        event __BelraTorGIF_DblClickEventHandler DblClick;
        event __BelraTorGIF_KeyPressEventHandler KeyPress;
    }

    public partial class BelraTorGIFClass
    {
        [DispId(1745027078)]
        public virtual extern string Filename { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027077)]
        public virtual extern int FrameStart { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027076)]
        public virtual extern int FrameEnd { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027075)]
        public virtual extern int Speed { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027074)]
        public virtual extern bool LoopAnimation { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027073)]
        public virtual extern bool PauseAnimation { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027072)]
        public virtual extern int CurrentFrame { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        public virtual extern event __BelraTorGIF_ClickEventHandler Click;
        public virtual extern event __BelraTorGIF_DblClickEventHandler DblClick;
        public virtual extern event __BelraTorGIF_KeyPressEventHandler KeyPress;
    }

    internal sealed partial class __BelraTorGIF_EventProvider
    {
        event __BelraTorGIF_ClickEventHandler __BelraTorGIF_Event.Click { add => add_Click(value); remove => remove_Click(value); }
        event __BelraTorGIF_DblClickEventHandler __BelraTorGIF_Event.DblClick { add => add_DblClick(value); remove => remove_DblClick(value); }
        event __BelraTorGIF_KeyPressEventHandler __BelraTorGIF_Event.KeyPress { add => add_KeyPress(value); remove => remove_KeyPress(value); }

        ~__BelraTorGIF_EventProvider()
        {
            ReleaseConnection();
        }

        /// <summary>
        /// Unadvises every sink still joined and releases the connection point; errors are ignored, as the
        /// control may already be gone.
        /// </summary>
        private void ReleaseConnection()
        {
            bool lockTaken = false;
            try
            {
                System.Threading.Monitor.Enter(this, ref lockTaken);
                if (m_ConnectionPoint == null) return;
                foreach (__BelraTorGIF_SinkHelper sinkHelper in m_aEventSinkHelpers)
                    m_ConnectionPoint.Unadvise(sinkHelper.m_dwCookie);
                if (Marshal.IsComObject(m_ConnectionPoint)) Marshal.ReleaseComObject(m_ConnectionPoint);
                m_ConnectionPoint = null;
                m_aEventSinkHelpers = null;
            }
            catch (Exception)
            {
            }
            finally
            {
                if (lockTaken) System.Threading.Monitor.Exit(this);
            }
        }
    }
}
