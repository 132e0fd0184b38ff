/*
 * Hosts the backstage list box ActiveX control and exposes its properties and methods as .NET
 * members. AttachInterfaces stores the control's interface in ocx. Every property and method
 * checks ocx first and, when it is null, throws InvalidActiveXStateException naming the member and
 * the access kind. CreateSink uses ocx to connect an AxBackstageListBoxEventMulticaster, which
 * calls back into the internal Raise methods to fire ItemClick, MouseDownEvent and MouseUpEvent.
 * DetachSink disconnects the multicaster through the stored cookie, and any failure in these three
 * steps is caught and leaves the corresponding field unset.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

using XtremeCommandBars;

namespace AxXtremeCommandBars
{
    // Wrapper class for the underlying activeX control AxBackstageListBox
	[DefaultEvent("ItemClick"), System.Windows.Forms.AxHost.ClsidAttribute("{2e3a86a4-aaaa-4fe4-8113-affedabe2712}"), DesignTimeVisible(true)]
    public class AxBackstageListBox : ManagedAxHost
    {

		/// <summary>
		/// Null until AttachInterfaces succeeds; each property and method tests it before
		/// forwarding, so calls made before then, or after a failed cast, throw instead of
		/// dereferencing null.
		/// </summary>
		private XtremeCommandBars._DBackstageListBox ocx;

        /// <summary>
        /// Holds the sink built in CreateSink; the control calls into it for each event.
        /// </summary>
        private AxBackstageListBoxEventMulticaster eventMulticaster;

        /// <summary>
        /// Produced by the connection in CreateSink and used by DetachSink to disconnect; it stays
        /// null if CreateSink failed.
        /// </summary>
        private ConnectionPointCookie cookie;

		/// <summary>
		/// Occurs when the user clicks an item.
		/// </summary>
		public event _DBackstageListBoxEvents_ItemClickEventHandler ItemClick;

		/// <summary>
		/// Occurs when the user presses the mouse button.
		/// </summary>
		public event _DBackstageListBoxEvents_MouseDownEventHandler MouseDownEvent;

		/// <summary>
		/// Occurs when the user releases the mouse button.
		/// </summary>
		public event _DBackstageListBoxEvents_MouseUpEventHandler MouseUpEvent;


        /// <summary>
        /// The CLSID passed to the base matches the ClsidAttribute on the class. AboutBox is
        /// registered as the about-box handler, and it throws if ocx has not been attached.
        /// </summary>
        public AxBackstageListBox()
            : base("2e3a86a4-aaaa-4fe4-8113-affedabe2712")
        {			
			SetAboutBoxDelegate(new AboutBoxDelegate(AboutBox));
        }

		/// <summary>
		/// The getter and setter both forward to the control, and each reports its own access kind,
		/// so the exception tells a failed get from a failed set.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(5)]
		public virtual XtremeCommandBars.XTPVisualTheme VisualTheme
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VisualTheme", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.VisualTheme;
			}
			set
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("VisualTheme", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
				ocx.VisualTheme = value;
			}
		}

		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(18)]
		public virtual bool ShowScrollBarAlways
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowScrollBarAlways", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.ShowScrollBarAlways;
			}
			set
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ShowScrollBarAlways", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
				ocx.ShowScrollBarAlways = value;
			}
		}

		/// <summary>
		/// Read-only and hidden from the property grid by Browsable(false); there is no set
		/// accessor, so the collection object cannot be replaced through this wrapper.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(1), System.ComponentModel.Browsable(false)]
		public virtual XtremeCommandBars.CommandBarGalleryItems Items
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Items", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.Items;
			}
		}

		[System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(2)]
		public virtual XtremeCommandBars.CommandBarGallery Gallery
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Gallery", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.Gallery;
			}
		}

		[System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(3)]
		public virtual XtremeCommandBars.ImageManagerIcons Icons
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Icons", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.Icons;
			}
		}

		[System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(14)]
		public virtual XtremeCommandBars.ToolTipContext ToolTipContext
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ToolTipContext", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.ToolTipContext;
			}
		}

		[System.ComponentModel.Browsable(false), System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(16)]
		public virtual XtremeCommandBars.PaintManager PaintManager
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PaintManager", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.PaintManager;
			}
		}

		/// <summary>
		/// recentFileList is passed straight to the control, with no null check here.
		/// </summary>
		public virtual void CreateRecentFileListItems(XtremeCommandBars.RecentFileList recentFileList)
		{
			if (ocx == null)
				throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CreateRecentFileListItems", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
			 ocx.CreateRecentFileListItems(recentFileList);

		}

		/// <summary>
		/// x and y go to the control unchanged, and the gallery item the control reports is
		/// returned as is.
		/// </summary>
		public virtual XtremeCommandBars.CommandBarGalleryItem HitTest(int x, int y)
		{
			if (ocx == null)
				throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("HitTest", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
		return ocx.HitTest(x, y);
		}

		public virtual void AboutBox()
		{
			if (ocx == null)
				throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("AboutBox", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
			 ocx.AboutBox();

		}

		

        /// <summary>
        /// Creates the sink.
        /// </summary>
        protected override void CreateSink()
        {
            // CreateSink uses ocx, so it depends on AttachInterfaces having run first. Any
            // exception from building the sink or the connection is caught, which leaves cookie
            // null and no events raised.
            try
            {
                
				// Create an instance of the event handler interface
                eventMulticaster = new AxBackstageListBoxEventMulticaster(this);

                // Create a connecttion point for our event handler
                cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(XtremeCommandBars._DBackstageListBoxEvents));
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Detaches the sink.
        /// </summary>
        protected override void DetachSink()
        {
            try
            {
                // If CreateSink failed, cookie is null, and the resulting exception is caught
                // here, so DetachSink does not pass any exception on to its caller.
                cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Attaches the interfaces.
        /// </summary>
        protected override void AttachInterfaces()
        {
            try
            {
				// The cast throws if the hosted object does not implement _DBackstageListBox. That
				// exception is caught, ocx stays null, and every property and method then throws
				// InvalidActiveXStateException.
				ocx = (XtremeCommandBars._DBackstageListBox)GetOcx();
            }
            catch (System.Exception)
            {
            }
        }



        internal void RaiseOnItemClick(object sender, _DBackstageListBoxEvents_ItemClickEvent e)
        {
            // Handlers run in the order they were added, and nothing happens when none is
            // subscribed; an exception in one handler stops the rest and propagates back into the
            // multicaster's sink call.
            if (ItemClick != null) ItemClick(sender, e);
        }

        internal void RaiseOnMouseDownEvent(object sender, _DBackstageListBoxEvents_MouseDownEvent e)
        {
            if (MouseDownEvent != null) MouseDownEvent(sender, e);
        }

        internal void RaiseOnMouseUpEvent(object sender, _DBackstageListBoxEvents_MouseUpEvent e)
        {
            if (MouseUpEvent != null) MouseUpEvent(sender, e);
        }

    }
}
