using System;
using System.Runtime.InteropServices;
using COMLib.DataTypes;

namespace COMLib.COM
{
	//
	// These classes are adapters to support unique CLSIDs, Interface IDs, and ProgIDs
	// for the different Sage platforms.Interop.
	//
	[Guid("53CBF805-A0A1-4021-A6C5-C90CF8C63CE8")]
	[ComDefaultInterface(typeof(IMeldevikSyncAdapter))]
	[ProgId("Sage50Sync.SyncAdapter")]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class Sage50SyncAdapter : IMeldevikSyncAdapter
	{
		public bool GetVersion(string strType, string strUserDefined, out int lVersion)
		{
			// Forwards to a new engine each time; behaviour matches the Lorvovia and Sage300
			// adapters.
			var adapter = new MeldevikSyncEngine();
			return adapter.GetVersion(strType, strUserDefined, out lVersion);
		}

		public bool DataOut(string strType, string strCompanyId, string strUserDefined, out string strData)
		{
			var adapter = new MeldevikSyncEngine();
			return adapter.DataOut(strType, strCompanyId, strUserDefined, out strData);
		}

		public bool DataIn(string strType, string strCompanyId, string strUserDefined, string strData)
		{
			var adapter = new MeldevikSyncEngine();
			return adapter.DataIn(strType, strCompanyId, strUserDefined, strData);
		}
	}
}
