/*
 * Receives the backstage button's COM events through the _DBackstageButtonEvents sink interface
 * and turns each into a .NET event on the owning AxBackstageButton. Each sink method packs its
 * arguments into a new argument object and passes it to the parent's matching Raise method, with
 * the parent as sender. For the key and drag events, whose parameters arrive by ref, the method
 * then copies the field back from the argument object, so the control sees whatever handlers
 * wrote. Click and DropDown carry no data and use a plain EventArgs. The argument classes are
 * plain field holders, and the delegates at the end give each event its handler signature.
 */
using System;
using System.Runtime.InteropServices;

using XtremeCommandBars;

namespace AxXtremeCommandBars
{
    // Event binder for connection point interface _DBackstageButtonEvents

    [ClassInterface(ClassInterfaceType.None)]
	public class AxBackstageButtonEventMulticaster : XtremeCommandBars._DBackstageButtonEvents
	{
		/// <summary>
		/// Set once by the constructor and used by every sink method in this class; each event is
		/// raised on this control, which is also passed as sender.
		/// </summary>
		private AxBackstageButton parent;

		/// <summary>
		/// No null check is made here, so a null parent surfaces only when the first event arrives,
		/// as a NullReferenceException inside the sink method.
		/// </summary>
		public AxBackstageButtonEventMulticaster(AxBackstageButton parent)
		{
			this.parent = parent;
		}

		public virtual void Click()
		{
			// Click has no payload, so a new empty EventArgs is built for each call.
			System.EventArgs e = new System.EventArgs();
			parent.RaiseOnClickEvent(parent, e);
		}

		public virtual void MouseDown(Int16 button, Int16 shift, int x, int y)
		{
			// The mouse values are copied into the event object; these parameters are not ref, so
			// changes a handler makes to e are never sent back to the control.
			_DBackstageButtonEvents_MouseDownEvent e = new _DBackstageButtonEvents_MouseDownEvent(button, shift, x, y);
			parent.RaiseOnMouseDownEvent(parent, e);
		}

		public virtual void MouseMove(Int16 button, Int16 shift, int x, int y)
		{
			_DBackstageButtonEvents_MouseMoveEvent e = new _DBackstageButtonEvents_MouseMoveEvent(button, shift, x, y);
			parent.RaiseOnMouseMoveEvent(parent, e);
		}

		public virtual void MouseUp(Int16 button, Int16 shift, int x, int y)
		{
			_DBackstageButtonEvents_MouseUpEvent e = new _DBackstageButtonEvents_MouseUpEvent(button, shift, x, y);
			parent.RaiseOnMouseUpEvent(parent, e);
		}

		/// <summary>
		/// keyCode arrives by ref: handlers see it as e.keyCode, and the value left there after the
		/// Raise call is written back. For example, a handler that sets e.keyCode to 0 makes the
		/// control receive 0.
		/// </summary>
		public virtual void KeyDown(ref Int16 keyCode, Int16 shift)
		{
			_DBackstageButtonEvents_KeyDownEvent e = new _DBackstageButtonEvents_KeyDownEvent(keyCode, shift);
			parent.RaiseOnKeyDownEvent(parent, e);
			// This must come after the Raise call, because reading e earlier would return the
			// incoming value unchanged.
			keyCode = e.keyCode;
		}

		public virtual void KeyPress(ref Int16 keyAscii)
		{
			_DBackstageButtonEvents_KeyPressEvent e = new _DBackstageButtonEvents_KeyPressEvent(keyAscii);
			parent.RaiseOnKeyPressEvent(parent, e);
			// Same write-back for KeyPress: if a handler replaces e.keyAscii, the control gets the
			// new code; if no handler touches it, keyAscii keeps its incoming value.
			keyAscii = e.keyAscii;
		}

		public virtual void KeyUp(ref Int16 keyCode, Int16 shift)
		{
			_DBackstageButtonEvents_KeyUpEvent e = new _DBackstageButtonEvents_KeyUpEvent(keyCode, shift);
			parent.RaiseOnKeyUpEvent(parent, e);
			// KeyUp mirrors KeyDown: only keyCode is written back, and shift is input only.
			keyCode = e.keyCode;
		}

		public virtual void DropDown()
		{
			// Like Click, DropDown passes an empty EventArgs, but through RaiseOnDropDown, whose
			// name has no Event suffix.
			System.EventArgs e = new System.EventArgs();
			parent.RaiseOnDropDown(parent, e);
		}

		public virtual void OLEDragOver(XtremeCommandBars.DataObject data, ref int effect, Int16 button, Int16 shift, int x, int y, Int16 state)
		{
			// Only drag-over carries state; the drag-drop argument type below has no such field.
			_DBackstageButtonEvents_OLEDragOverEvent e = new _DBackstageButtonEvents_OLEDragOverEvent(data, effect, button, shift, x, y, state);
			parent.RaiseOnOLEDragOver(parent, e);
			// effect is the only value returned to the control from a drag-over, so handlers
			// choose the drop effect by setting e.effect.
			effect = e.effect;
		}

		public virtual void OLEDragDrop(XtremeCommandBars.DataObject data, ref int effect, Int16 button, Int16 shift, int x, int y)
		{
			_DBackstageButtonEvents_OLEDragDropEvent e = new _DBackstageButtonEvents_OLEDragDropEvent(data, effect, button, shift, x, y);
			parent.RaiseOnOLEDragDrop(parent, e);
			// As with drag-over, the value of e.effect after the Raise call is what the drop
			// reports back through the ref parameter.
			effect = e.effect;
		}
	}

    
    /// <summary>
    /// Fields are public and mutable so a handler can rewrite keyCode before KeyDown copies it
    /// back.
    /// </summary>
    public class _DBackstageButtonEvents_KeyDownEvent
    {
        public Int16 keyCode;
        public Int16 shift;

        public _DBackstageButtonEvents_KeyDownEvent(Int16 keyCode, Int16 shift)
        {
            this.keyCode = keyCode;
            this.shift = shift;
        }


    }

    public class _DBackstageButtonEvents_KeyPressEvent
    {
        /// <summary>
        /// The sink reads keyAscii back after the Raise call, so a handler's write here changes the
        /// key passed on to the control.
        /// </summary>
        public Int16 keyAscii;

        public _DBackstageButtonEvents_KeyPressEvent(Int16 keyAscii)
        {
            this.keyAscii = keyAscii;
        }


    }

    public class _DBackstageButtonEvents_KeyUpEvent
    {
        public Int16 keyCode;
        public Int16 shift;

        public _DBackstageButtonEvents_KeyUpEvent(Int16 keyCode, Int16 shift)
        {
            this.keyCode = keyCode;
            this.shift = shift;
        }


    }

    /// <summary>
    /// The mouse down, move and up holders share the same four fields; only the sink fills them,
    /// and nothing reads them back.
    /// </summary>
    public class _DBackstageButtonEvents_MouseDownEvent
    {
        public Int16 button;
        public Int16 shift;
        public int x;
        public int y;

        public _DBackstageButtonEvents_MouseDownEvent(Int16 button, Int16 shift, int x, int y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    public class _DBackstageButtonEvents_MouseMoveEvent
    {
        public Int16 button;
        public Int16 shift;
        public int x;
        public int y;

        public _DBackstageButtonEvents_MouseMoveEvent(Int16 button, Int16 shift, int x, int y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    public class _DBackstageButtonEvents_MouseUpEvent
    {
        public Int16 button;
        public Int16 shift;
        public int x;
        public int y;

        public _DBackstageButtonEvents_MouseUpEvent(Int16 button, Int16 shift, int x, int y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    /// <summary>
    /// effect stays writable: the multicaster reads it back after the handlers run.
    /// </summary>
    public class _DBackstageButtonEvents_OLEDragOverEvent
    {
        public XtremeCommandBars.DataObject data;
        public int effect;
        public Int16 button;
        public Int16 shift;
        public int x;
        public int y;
        public Int16 state;

        public _DBackstageButtonEvents_OLEDragOverEvent(XtremeCommandBars.DataObject data, int effect, Int16 button, Int16 shift, int x, int y, Int16 state)
        {
            this.data = data;
            this.effect = effect;
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
            this.state = state;
        }
    }

    public class _DBackstageButtonEvents_OLEDragDropEvent
    {
        public XtremeCommandBars.DataObject data;
        /// <summary>
        /// Unlike the drag-over holder there is no state field; effect is the only field the sink
        /// reads back.
        /// </summary>
        public int effect;
        public Int16 button;
        public Int16 shift;
        public int x;
        public int y;

        public _DBackstageButtonEvents_OLEDragDropEvent(XtremeCommandBars.DataObject data, int effect, Int16 button, Int16 shift, int x, int y)
        {
            this.data = data;
            this.effect = effect;
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    /// <summary>
    /// Represents a method that will handle the KeyDown event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_KeyDownEventHandler(object sender, _DBackstageButtonEvents_KeyDownEvent e);

    /// <summary>
    /// Represents a method that will handle the KeyPress event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_KeyPressEventHandler(object sender, _DBackstageButtonEvents_KeyPressEvent e);

    /// <summary>
    /// Represents a method that will handle the KeyUp event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_KeyUpEventHandler(object sender, _DBackstageButtonEvents_KeyUpEvent e);

    /// <summary>
    /// Represents a method that will handle the MouseDown event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_MouseDownEventHandler(object sender, _DBackstageButtonEvents_MouseDownEvent e);

    /// <summary>
    /// Represents a method that will handle the MouseMove event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_MouseMoveEventHandler(object sender, _DBackstageButtonEvents_MouseMoveEvent e);

    /// <summary>
    /// Represents a method that will handle the MouseUp event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_MouseUpEventHandler(object sender, _DBackstageButtonEvents_MouseUpEvent e);

    /// <summary>
    /// Represents a method that will handle the OLEDragDrop event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_OLEDragDropEventHandler(object sender, _DBackstageButtonEvents_OLEDragDropEvent e);

    /// <summary>
    /// Represents a method that will handle the OLEDragOver event of a XtremeCommandBars.BackstageButton.
    /// </summary>
    public delegate void _DBackstageButtonEvents_OLEDragOverEventHandler(object sender, _DBackstageButtonEvents_OLEDragOverEvent e);
    

}
