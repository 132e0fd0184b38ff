/*
 * Hosts the backstage separator ActiveX control and forwards its Vertical and MarkupText
 * properties and AboutBox to it. AttachInterfaces stores the control's interface in ocx. Each
 * member checks ocx and throws InvalidActiveXStateException with the member name and access kind
 * when it is null. CreateSink connects an AxBackstageSeparatorEventMulticaster that handles no
 * events, and DetachSink disconnects it through the saved cookie. Exceptions in these setup steps
 * are caught and leave the fields null.
 */
using System;
using System.ComponentModel;
using System.Runtime.InteropServices;

using XtremeCommandBars;

namespace AxXtremeCommandBars
{
    // Wrapper class for the underlying activeX control AxBackstageSeparator
	[DesignTimeVisible(true), System.Windows.Forms.AxHost.ClsidAttribute("{eac50828-7686-4638-be5d-85f1c01a191f}")]
    public class AxBackstageSeparator : ManagedAxHost
    {

		/// <summary>
		/// Null until AttachInterfaces casts the hosted object; Vertical, MarkupText and AboutBox
		/// all throw while it is null.
		/// </summary>
		private XtremeCommandBars._DBackstageSeparator ocx;

        private AxBackstageSeparatorEventMulticaster eventMulticaster;

        private ConnectionPointCookie cookie;

        /// <summary>
        /// Uses the same CLSID as the class attribute; AboutBox becomes the about-box handler and
        /// throws while ocx is null.
        /// </summary>
        public AxBackstageSeparator()
            : base("eac50828-7686-4638-be5d-85f1c01a191f")
        {			
			SetAboutBoxDelegate(new AboutBoxDelegate(AboutBox));
        }

		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(1)]
		public virtual bool Vertical
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Vertical", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.Vertical;
			}
			set
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Vertical", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
				ocx.Vertical = value;
			}
		}

		/// <summary>
		/// Get and set forward the string unchanged, and each reports its own access kind when ocx
		/// is null.
		/// </summary>
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Hidden), DispId(-518)]
		public virtual string MarkupText
		{
			get
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MarkupText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
				return ocx.MarkupText;
			}
			set
			{
				if (ocx == null)
					throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("MarkupText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
				ocx.MarkupText = value;
			}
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
            // The sink has no event methods, but a connection is still made; a failure is caught
            // and leaves cookie null.
            try
            {
                
				// Create an instance of the event handler interface
                eventMulticaster = new AxBackstageSeparatorEventMulticaster(this);

                // Create a connecttion point for our event handler
                cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(XtremeCommandBars._DBackstageSeparatorEvents));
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
                // A null cookie after a failed CreateSink makes this call throw, and the catch
                // keeps DetachSink from passing the exception on.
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
				// A failed cast is caught and leaves ocx null, so later calls to the properties or
				// AboutBox throw InvalidActiveXStateException.
				ocx = (XtremeCommandBars._DBackstageSeparator)GetOcx();
            }
            catch (System.Exception)
            {
            }
        }

    }
}
