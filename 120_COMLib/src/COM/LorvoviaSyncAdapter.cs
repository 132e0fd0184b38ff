/*
 * Exposes the sync engine to COM under its own class ID and ProgID. Each of the three interface
 * calls builds a new MeldevikSyncEngine and returns that engine's result unchanged, so all
 * behaviour lives in the engine and in the processor it picks.
 */
using System;
using System.Runtime.InteropServices;
using COMLib.DataTypes;

namespace COMLib.COM
{
	//
	// These classes are adapters to support unique CLSIDs, Interface IDs, and ProgIDs
	// for the different Sage platforms.Interop.
	//
	[Guid("76125CA8-9B00-46DC-ADE8-B3245B63F5EB")]
	[ComDefaultInterface(typeof(IMeldevikSyncAdapter))]
	[ProgId("MasBPS.SyncAdapter")]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class LorvoviaSyncAdapter : IMeldevikSyncAdapter
	{
		public bool GetVersion(string strType, string strUserDefined, out int lVersion)
		{
			// A fresh engine per call is enough because the engine keeps no fields; shared state
			// sits in the SyncData and ProcessorState singletons.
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
