/*
 * Sink for the backstage list box's COM events. Each method wraps its arguments in an argument
 * object and hands it to the owning AxBackstageListBox, which fires the matching .NET event with
 * itself as sender. No parameter is passed by ref, so nothing a handler writes into the argument
 * objects reaches the control. The argument classes and delegates that follow define what handlers
 * receive.
 */
using System;
using System.Runtime.InteropServices;

using XtremeCommandBars;

namespace AxXtremeCommandBars
{
    // Event binder for connection point interface _DBackstageListBoxEvents

    [ClassInterface(ClassInterfaceType.None)]
	public class AxBackstageListBoxEventMulticaster : XtremeCommandBars._DBackstageListBoxEvents
	{
		/// <summary>
		/// Set by the constructor; every sink method raises its event through this control.
		/// </summary>
		private AxBackstageListBox parent;

		public AxBackstageListBoxEventMulticaster(AxBackstageListBox parent)
		{
			this.parent = parent;
		}

		public virtual void ItemClick(XtremeCommandBars.CommandBarGalleryItem item)
		{
			// item is the gallery item reported by the control and reaches handlers as e.item,
			// unchecked.
			_DBackstageListBoxEvents_ItemClickEvent e = new _DBackstageListBoxEvents_ItemClickEvent(item);
			parent.RaiseOnItemClick(parent, e);
		}

		public virtual void MouseDown(Int16 button, Int16 shift, int x, int y)
		{
			// button, shift, x and y are copied in the order received; MouseDown and MouseUp use
			// separate argument types with the same shape.
			_DBackstageListBoxEvents_MouseDownEvent e = new _DBackstageListBoxEvents_MouseDownEvent(button, shift, x, y);
			parent.RaiseOnMouseDownEvent(parent, e);
		}

		public virtual void MouseUp(Int16 button, Int16 shift, int x, int y)
		{
			_DBackstageListBoxEvents_MouseUpEvent e = new _DBackstageListBoxEvents_MouseUpEvent(button, shift, x, y);
			parent.RaiseOnMouseUpEvent(parent, e);
		}
	}

   
    public class _DBackstageListBoxEvents_ItemClickEvent
    {
        public XtremeCommandBars.CommandBarGalleryItem item;

        public _DBackstageListBoxEvents_ItemClickEvent(XtremeCommandBars.CommandBarGalleryItem item)
        {
            this.item = item;
        }


    }

    /// <summary>
    /// Represents a method that will handle the ItemClick event of a XtremeCommandBars.BackstageListBox.
    /// </summary>
    public class _DBackstageListBoxEvents_MouseDownEvent
    {
        /// <summary>
        /// Public fields filled once by the constructor; handlers may read or change them, but
        /// changes are not sent back to the control.
        /// </summary>
        public Int16 button;
        public Int16 shift;
        public int x;
        public int y;

        public _DBackstageListBoxEvents_MouseDownEvent(Int16 button, Int16 shift, int x, int y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    public class _DBackstageListBoxEvents_MouseUpEvent
    {
        public Int16 button;
        public Int16 shift;
        public int x;
        public int y;

        public _DBackstageListBoxEvents_MouseUpEvent(Int16 button, Int16 shift, int x, int y)
        {
            this.button = button;
            this.shift = shift;
            this.x = x;
            this.y = y;
        }
    }

    /// <summary>
    /// Handler signature for ItemClick, which the list box declares as its default event.
    /// </summary>
    public delegate void _DBackstageListBoxEvents_ItemClickEventHandler(object sender, _DBackstageListBoxEvents_ItemClickEvent e);

    /// <summary>
    /// Represents a method that will handle the MouseDown event of a XtremeCommandBars.BackstageListBox.
    /// </summary>
    public delegate void _DBackstageListBoxEvents_MouseDownEventHandler(object sender, _DBackstageListBoxEvents_MouseDownEvent e);

    /// <summary>
    /// Represents a method that will handle the MouseUp event of a XtremeCommandBars.BackstageListBox.
    /// </summary>
    public delegate void _DBackstageListBoxEvents_MouseUpEventHandler(object sender, _DBackstageListBoxEvents_MouseUpEvent e);


}
