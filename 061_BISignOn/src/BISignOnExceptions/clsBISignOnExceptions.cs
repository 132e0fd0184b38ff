/*
 * Defines sign-on exception types whose Message is built on demand from project resource strings
 * and the detail each constructor stores, instead of being passed to the base Exception. The
 * abstract base has only a protected parameterless constructor, so these types share one catch
 * target and carry no inner exception.
 */
using System;
using BISignOn.Properties;

namespace BISignOnExceptions
{
	public abstract class ExBISignOnException : Exception
	{
		protected ExBISignOnException()
		{
		}
	}

	public class ExConnectFailed : ExBISignOnException
	{
		private string nativeErr = "";

		/// <summary>
		/// In most cases the native error message isn't relevant in understanding the connection problem.
		/// However the error can be useful so it's provided here for debuging.
		/// </summary>
		public ExConnectFailed(string NativeErrorMsg)
		{
			nativeErr = NativeErrorMsg;
		}

		public override string Message
		{
			// The resource message comes first, then a separator, then the native text; an empty
			// native message leaves only the resource text and the separator.
			get { return Resources.MsgConnectFailed + "\n\r \n\r" + nativeErr; }
		}
	}

	public class ExPathDoesNotExist : ExBISignOnException
	{
		private string specifiedPath = "";

		public ExPathDoesNotExist(string Path)
		{
			specifiedPath = Path;
		}

		public override string Message
		{
			get { return string.Format(Resources.MsgPathDoesNotExist, specifiedPath); }
		}
	}

	public class ExPathMandatory : ExBISignOnException
	{
		private string pathDescription = "";

		public ExPathMandatory(string PathAlias)
		{
			pathDescription = PathAlias;
		}

		public override string Message
		{
			get { return string.Format(Resources.MsgPathMandatory, pathDescription); }
		}
	}

	public class ExBridgeComponentValidationMessage : ExBISignOnException
	{
		private string strBridgeErrorMsg = "";

		public ExBridgeComponentValidationMessage(string BridgeErrorMsg)
		{
			strBridgeErrorMsg = BridgeErrorMsg;
		}

		public override string Message
		{
			// The bridge text is returned unchanged, with no resource wrapping.
			get { return strBridgeErrorMsg; }
		}
	}
}
