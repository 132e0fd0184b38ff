/*
 * Lets a host observe status text and each XML payload in and out. Each Raise copies the handler
 * to a local so an unsubscribe between the null check and the call cannot leave it null.
 */
using System;

namespace COMLib.DataTypes
{
	public partial class SyncData
	{
		public event EventHandler<string> StatusUpdate;
		public event EventHandler<string> DataInPayload;
		public event EventHandler<string> DataOutPayload;

		public void RaiseStatusUpdate(object sender, string value)
		{
			EventHandler<string> sayHello = StatusUpdate;
			if (sayHello != null) sayHello(sender, value);
		}

		public void RaiseDataInPayload(object sender, string value)
		{
			EventHandler<string> sayHello = DataInPayload;
			if (sayHello != null) sayHello(sender, value);
		}

		public void RaiseDataOutPayload(object sender, string value)
		{
			EventHandler<string> sayHello = DataOutPayload;
			if (sayHello != null) sayHello(sender, value);
		}
	}
}
