/*
 * Pass-through helpers that each take a reference to an interface value and return it typed as
 * that same interface, with no conversion or check. None of them writes to its ref parameter, so
 * callers' variables stay as they were. A shared instance lives in UpgradeSupport.ICast_definst.
 */
using System;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;

namespace PLLIB
{
	public class ICast
	{
		public IBrowsable CastXBrowsable(ref IBrowsable OBrowsable)
		{
			return OBrowsable;
		}
		public IDeletable CastXDeletable(ref IDeletable ODeletable)
		{
			return ODeletable;
		}
		public IEditable CastXEditable(ref IEditable OEditable)
		{
			return OEditable;
		}
		public IDisplay CastXDisplay(ref IDisplay OBrowsable)
		{
			return OBrowsable;
		}
		public ISnapDetails CastXSnapDetails(ref ISnapDetails OBrowsable)
		{
			return OBrowsable;
		}
		/// <summary>
		/// Unlike the others, passes the argument through RuntimeHelpers.GetObjectValue, which
		/// copies a boxed value type so the caller gets its own box; reference-type objects come
		/// back as the same reference.
		/// </summary>
		public Object CastXObject(ref Object OBrowsable)
		{
			return RuntimeHelpers.GetObjectValue(OBrowsable);
		}
		public ICustomMethods CastXCustomMethods(ref ICustomMethods OBrowsable)
		{
			return OBrowsable;
		}
		public ISelectable CastXSelectable(ref ISelectable OBrowsable)
		{
			return OBrowsable;
		}
		public ISignalUI CastXSignalUI(ref ISignalUI OBrowsable)
		{
			return OBrowsable;
		}
		public IMessageBoard CastXMessageBoard(ref IMessageBoard OBrowsable)
		{
			return OBrowsable;
		}
		public IDescribeMyChildren CastXDescribeMyChildren(ref IDescribeMyChildren OBrowsable)
		{
			return OBrowsable;
		}
		public ICopy CastXCopy(ref ICopy OBrowsable)
		{
			return OBrowsable;
		}
		public IPasteInto CastXPasteInto(ref IPasteInto OBrowsable)
		{
			return OBrowsable;
		}
        public IParseable CastXParseable(ref IParseable OBrowsable)
        {
            return OBrowsable;
        }
        public ITrace CastXTrace(ref ITrace OBrowsable)
        {
            return OBrowsable;
        }
    }
}
