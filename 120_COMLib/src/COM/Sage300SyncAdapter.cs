/*
 * Second COM registration of the same engine, with a separate class ID and ProgID. Every method
 * creates a MeldevikSyncEngine and passes its arguments and out values straight through, so
 * callers of either registration get identical results.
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
	[Guid("E183507A-CCF1-49DB-B0AB-8C5BD1CAC3BD")]
	[ComDefaultInterface(typeof(IMeldevikSyncAdapter))]
	[ProgId("Sage300DirectDeposit.SyncAdapter")]
	[ClassInterface(ClassInterfaceType.None)]
	public sealed class Sage300SyncAdapter : IMeldevikSyncAdapter
	{
		public bool GetVersion(string strType, string strUserDefined, out int lVersion)
		{
			// The engine holds no state of its own, so building one per call changes nothing
			// between calls; data shared across calls lives in the singletons.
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
