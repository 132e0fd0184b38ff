using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Reflection;
using System.Runtime.ExceptionServices;
using System.Runtime.InteropServices;

/// <summary>A host site that wraps a native window handle.</summary>
/// <seealso cref="T:System.Object" />
public class ClrHostSite : IWin32Window
{
        /// <summary>Create a CLR host site.</summary>
        /// <param name="hWnd">The window handle.</param>
        public
        unsafe ClrHostSite(
            HWND__* hWnd
            )
        {
            // Stores the native handle without taking ownership, so this site never destroys the
            // window it wraps.
            m_hWnd = hWnd;
        }

        /// <summary>Gets the handle.</summary>
        /// <value>The handle.</value>
        public virtual unsafe IntPtr Handle
        {
            get
            {
                // Exposes the native handle so WinForms can use this object as an owner window
                // through IWin32Window.
                return (IntPtr)(void*)m_hWnd;
            }
        }

        /// <summary>The window handle.</summary>
        private unsafe HWND__* m_hWnd;
};

/// <summary>A form attached to a native window.</summary>
/// <seealso cref="T:System.Windows.Forms.Form" />
public class ClrForm : Form
{
        /// <summary>Handles the form closing event.</summary>
        private void 
        EvFormClose(
            object sender,
            FormClosingEventArgs e
        )
        {
            // Detaches the managed form from the native window before cancelling, so the native
            // window survives the managed close request.
            unsafe
            {
                ((NativeWindow)(object)WindowTarget).ReleaseHandle();
                // Cancels the managed close and hands closing back to the host; the host receives
                // WM_CLOSE and decides how the window goes away.
                e.Cancel = true;
                // The native window may already be destroyed by the time the form closes, so
                // WM_CLOSE is posted only to a live handle.
                if (HostBridge.IsWindow(m_Hwnd) != 0)
                    HostBridge.PostMessageW(m_Hwnd, 0x0010 /* WM_CLOSE */, 0, 0);
                // Keeps the form reachable until the posted close and the handle release above
                // have finished.
                GC.KeepAlive(this);
            }
        }

        /// <summary>Finds the focused control.</summary>
        /// <param name="control">The control to start from.</param>
        /// <returns>The focused control, or null.</returns>

        private Control 
        FindFocusedControl(
            Control control
            )
        {
            // A container with no active control ends the walk here and yields null.
            if (control == null)
                return null;
            // Nested containers delegate focus to their active child, so the walk recurses until
            // it reaches a leaf control. A control whose exact type is ContainerControl is treated
            // as a leaf, because IsSubclassOf excludes the type itself.
            if (control.GetType().IsSubclassOf(typeof(ContainerControl)))
            {
                ContainerControl container = (ContainerControl)control;
                return FindFocusedControl(container.ActiveControl);
            }

            return control;
        }
        
        /// <summary>Executes the 'tab key' action.</summary>
        /// <param name="shift">true to shift.</param>

        private void 
        OnTabKey(
            [MarshalAs(UnmanagedType.U1)] 
            bool shift
        )
        {
            // Starts from the innermost focused control so tabbing moves through nested containers
            // as well as through the form's direct children.
            Control ctrl = FindFocusedControl(ActiveControl);
            // Shift+Tab goes backward. The trailing flags limit the move to tab stops, include
            // nested children and wrap around at the ends.
            SelectNextControl(ctrl, (shift) ? false : true, true, true, true);
        }

        /// <summary>Raises the keypress event.</summary>
        /// <param name="e">Key press event information.</param>

        protected override void
        OnKeyPress(
            KeyPressEventArgs e
        )
        {
            // A tab character that slips past OnKeyDown is also consumed here, so the host never
            // receives it.
            if (e.KeyChar == '\t')
            {
                // Only Shift alone counts; Shift combined with Ctrl or Alt moves forward.
                bool shift = (ModifierKeys == Keys.Shift);
                OnTabKey(shift);
                e.Handled = true;
            }
        }
        
        /// <summary>Raises the key down event.</summary>
        /// <param name="e">Key event information.</param>

        protected override void
        OnKeyDown(
            KeyEventArgs e
        )
        {
            // Only a bare Tab or Shift+Tab reaches here; Ctrl+Tab and other combinations go to the
            // base handling unchanged.
            if (e.KeyData == Keys.Tab)
            {
                bool shift = (ModifierKeys == Keys.Shift);
                OnTabKey(shift);
                // Suppressing the key press stops a matching KeyPress from running OnTabKey a
                // second time.
                e.SuppressKeyPress = true;
                e.Handled = true;
            }
        }
        
        /// <summary>Create a CLR host form.</summary>
        /// <param name="hWnd">The window handle.</param>
        public 
        unsafe ClrForm(
            HWND__* hWnd
            )
        {
            // If any step of construction throws, the finally block disposes the partly built form
            // so it does not keep a handle or a handler.
            bool success = false;
            try
            {
                m_Hwnd = hWnd;

                //
                // NOTE: Create the host site for the control itself.
                //
                m_Host = new ClrHostSite(hWnd);

                //
                // NOTE: Setup the form closing event handler.
                //
                m_FormClosing = new FormClosingEventHandler(EvFormClose);

                //
                // NOTE: Add support for form closing event.
                //
                FormClosing += m_FormClosing;

                //
                // NOTE: Handle special keypresses for tabs, etc.
                //
                KeyPreview = true;

                //
                // NOTE: Finally, assign the Win32 control window handle.
                //
                IntPtr handle = m_Host.Handle;
                ((NativeWindow)(object)WindowTarget).AssignHandle(handle);

                // Set only after the handle is assigned, which is the last step that can fail.
                success = true;
            }
            finally
            {
                if (!success)
                {
                    // Calls base.Dispose directly, skipping this class's Cleanup, because fields
                    // may still be unset when construction fails.
                    base.Dispose(true);
                }
            }
        }

        private void Cleanup()
        {
            // Unhooks the same delegate instance that was added in the constructor; a new delegate
            // would not match the one subscribed.
            FormClosing -= m_FormClosing;
            m_FormClosing = null;
            m_Host = null;
        }
        
        /// <summary>Gets the window handle.</summary>
        /// <returns>The window handle.</returns>
        public 
        unsafe IntPtr 
        GetHwnd()
        {
            return (IntPtr)(void*)m_Hwnd;
        }

        /// <summary>Releases the unmanaged resources used by the Form and optionally
        /// 		 releases the managed resources.</summary>
        /// <param name="disposing">true to release both managed and unmanaged resources;
        /// 							false to release only unmanaged resources.</param>
        [HandleProcessCorruptedStateExceptions()]
        protected override void
        Dispose(
            [MarshalAs(UnmanagedType.U1)]
            bool disposing
            )
        {
            // Managed state is cleaned only on explicit disposal. The base dispose still runs even
            // if Cleanup throws.
            if (disposing)
            {
                try
                {
                    Cleanup();
                }
                finally
                {
                    base.Dispose(true);
                }
            }
            else
            {
                base.Dispose(false);
            }
        }
        
        private unsafe HWND__* m_Hwnd;
        private ClrHostSite m_Host;
        private FormClosingEventHandler m_FormClosing;
};

/// <summary>The CLR event.</summary>
/// <seealso cref="T:System.MarshalByRefObject" />
/// <seealso cref="T:System.IDisposable" />
internal partial class ClrEvent : MarshalByRefObject, IDisposable
{

        private int m_Object;
        private unsafe void* m_Callback;
        private Delegate m_Delegate;
        private EventInfo m_Event;

        /// <summary>Does action.</summary>

        private unsafe void
        E()
        {
            Handler(0, 0);
        }
        
        /// <summary>Create a CLR event wrapper.</summary>
        /// <param name="object">The object to look for event callbacks.</param>
        /// <param name="callback">The event callback.</param>
        /// <param name="eventInfo">Information about the event.</param>

        public
        unsafe ClrEvent(
            int @object,
            void* callback,
            EventInfo eventInfo
        )
        {
            // The object value and the callback are kept here only to be handed back to the host;
            // this class never dereferences them.
            m_Object = @object;
            m_Callback = callback;
            m_Delegate = null;
            m_Event = eventInfo;
        }
        
        private void Cleanup()
        {
            m_Event = null;
            m_Delegate = null;
        }
        
        /// <summary>Gets the name.</summary>
        /// <returns>The name.</returns>
        public
        string 
        GetName()
        {
            // Returns an empty name after cleanup, so name lookups skip disposed entries instead
            // of throwing.
            return m_Event != null ? m_Event.Name : "";
        }
        
        /// <summary>Disable this instance.</summary>
        /// <param name="sender">The sender.</param>
        /// <returns>An int.</returns>
        public
        int 
        Disable(
            object sender
        )
        {
            // A handler that is not attached makes this a no-op that returns 0, so calling it
            // twice is harmless.
            if (m_Delegate != null)
            {
                try
                {
                    //
                    // NOTE: Find the event handler "remove" method.
                    //
                    MethodInfo method = m_Event.GetRemoveMethod();

                    //
                    // NOTE: Get the "sender" object to use when invoking the
                    //       "remove" method.
                    //
                    object sendObj = null;

                    // A static remove accessor takes no target, so the sender is only required for
                    // instance events.
                    if (!method.IsStatic)
                    {
                        //
                        // NOTE: Instance methods require a non-null sender.
                        //
                        if (sender == null)
                            return unchecked((int)0x80004003);

                        //
                        // NOTE: Assume the "sender" object is correct for
                        //       this instance method.
                        //
                        sendObj = sender;
                    }

                    object[] args = new object[1];
                    args[0] = m_Delegate;

                    //
                    // NOTE: Try to remove the event handler of the
                    // NOTE: underlying object.
                    //
                    method.Invoke(sendObj, args);

                    // Cleared only after a successful removal, so IsEnabled reports false once the
                    // handler is gone.
                    m_Delegate = null;
                }
                catch (System.Exception e)
                {
                    // Clears the handler even on failure, so a later DisableAll does not try the
                    // same removal again.
                    m_Delegate = null; // NOTE: Already tried, will not retry.

                    return HostBridge.ClrSetExceptionMessage(e);
                }
                finally
                {
                    GC.KeepAlive(this);
                }
            }

            GC.KeepAlive(this);
            return 0;
        }
        
        /// <summary>Query if this instance is enabled.</summary>
        /// <returns>true if enabled, false if not.</returns>
        [return: MarshalAs(UnmanagedType.U1)]
        public
        bool 
        IsEnabled()
        {
            // Reports whether the handler is currently subscribed.
            return m_Delegate != null ? true : false;
        }

    /// <summary>Does something.</summary>
    /// <param name="disposing">The disposing.</param>

    protected virtual void 
    Dispose(
        [MarshalAs(UnmanagedType.U1)] 
        bool disposing
        )
    {
        if (disposing)
        {
            // A finalizer path drops nothing here; only explicit disposal releases the reflection
            // references.
            Cleanup();
        }
    }

    /// <summary>Does something.</summary>

    public void 
    Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}

/// <summary>The CLR events.</summary>
/// <seealso cref="T:System.IDisposable" />
internal class ClrEvents : IDisposable
{

        private int m_Object;
        private unsafe void* m_Callback;
        private object m_Sender;
        private List<ClrEvent> m_Events;

        /// <summary>Loads the events.</summary>
        /// <param name="type">The type.</param>

        private unsafe void 
        LoadEvents(
            Type type
        )
        {
            // Creates one wrapper per public event of the type, all sharing the same object value
            // and callback.
            EventInfo[] events = type.GetEvents();
            for (int index = 0; index < events.Length; index++)
            {
                ClrEvent item = new ClrEvent(m_Object, m_Callback,
                    events[index]);

                m_Events.Add(item);
            }
        }
        
        /// <summary>Create a CLR event wrapper.</summary>
        /// <param name="object">The object to look for event callbacks.</param>
        /// <param name="callback">The event callback.</param>
        /// <param name="sender">The sender of the events.</param>
        /// <param name="type">The interface type that defines the events.</param>
        
        public
        unsafe ClrEvents(
            int @object,
            void* callback,
            object sender,
            Type type
        )
        {
            m_Events = new List<ClrEvent>();

            m_Object = @object;
            m_Sender = sender;
            m_Callback = callback;

            LoadEvents(type);
        }
        
        private unsafe void Cleanup()
        {
            // Detaches every handler before the list is dropped, so no subscription outlives this
            // instance.
            DisableAll();

            m_Events = null;
            m_Sender = null;
            m_Callback = null;
            m_Object = 0;
        }

        /// <summary>Enables the event described by eventName.</summary>
        /// <param name="eventName">Name of the event.</param>
        /// <returns>An int.</returns>

        public
        unsafe int
        EnableEvent(
            sbyte* eventName
        )
        {
            // Reads eventName as a null-terminated 8-bit string. Matching is case-insensitive, and
            // the first match wins.
            string name = new string(eventName);
            for (int index = 0; index < m_Events.Count; index++)
            {
                if (name.Equals(m_Events[index].GetName(),
                        StringComparison.OrdinalIgnoreCase))
                {
                    return m_Events[index].Enable(m_Sender);
                }
            }
            // An HRESULT returned when no event has the given name.
            return unchecked((int)0x80020004);
        }

    /// <summary>Disables the event described by eventName.</summary>
    /// <param name="eventName">Name of the event.</param>
    /// <returns>An int.</returns>

    public
    unsafe int
    DisableEvent(
        sbyte* eventName
        )
    {
        string name = new string(eventName);
        for (int index = 0; index < m_Events.Count; index++)
        {
            if (name.Equals(m_Events[index].GetName(),
                    StringComparison.OrdinalIgnoreCase))
            {
                return m_Events[index].Disable(m_Sender);
            }
        }
        return unchecked((int)0x80020004);
    }

    /// <summary>Disables all.</summary>

    public
    void 
    DisableAll()
    {
        // Errors from individual events are ignored, so one failure does not stop the rest from
        // being disabled.
        for (int index = 0; index < m_Events.Count; index++)
        {
            m_Events[index].Disable(m_Sender);
        }
    }

    /// <summary>Number of.</summary>
    /// <returns>The total number of.</returns>

    public
    int
    GetCount()
    {
        return m_Events.Count;
    }

    /// <summary>Does something.</summary>
    /// <param name="disposing">The disposing.</param>

    protected virtual void 
    Dispose(
        [MarshalAs(UnmanagedType.U1)] 
        bool disposing
        )
    {
        if (disposing)
        {
            Cleanup();
        }
    }

    /// <summary>Does something.</summary>

    public void 
    Dispose()
    {
        Dispose(true);
        GC.SuppressFinalize(this);
    }
}
