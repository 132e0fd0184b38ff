/*
 * Dispatcher behind every COM adapter. GetVersion answers version 1 for the seven known data
 * types. DataOut and DataIn ask ProcessorFactory for a processor by type, delegate to it, then
 * publish the payload through the SyncData events so listeners see each exchanged document.
 */
using System;
using COMLib.DataTypes;
using COMLib.Processors;

namespace COMLib.COM
{
	public class MeldevikSyncEngine : IMeldevikSyncAdapter
	{
		public bool GetVersion(string strType, string strUserDefined, out int lVersion)
		{
			lVersion = 0;
			// Any type outside this list throws instead of returning false; the list matches the
			// types ProcessorFactory accepts.
			switch (strType)
			{
				case SyncDataTypes.DD_UPDATE_CLIENT_STATUS:
				case SyncDataTypes.DD_UPDATE_STATUS:
				case SyncDataTypes.DD_PRENOTE_STATUS:
				case SyncDataTypes.DD_PRENOTES:
				case SyncDataTypes.DD_PAYCHECKS:
				case SyncDataTypes.DD_PAYCHECK_STATUS:
				case SyncDataTypes.DD_FEES_IMPORT:
					lVersion = 1;
					break;
				default:
					throw new Exception("GetVersion(): Invalid Type [" + strType + "]");
			}

			return true;
		}

		public bool DataOut(string strType, string strCompanyId, string strUserDefined, out string strData)
		{
			bool retVal = true;

			var adapter = ProcessorFactory.Create(strType);

			if (adapter != null)
			{
				retVal = adapter.DataOut(strType, strCompanyId, strUserDefined, out strData);
			}
			else
			{
				strData = "<XMLTransport/>";
				retVal = true;
			}

			// Raised only if the processor returned without throwing, and carries the XML just
			// produced.
			SyncData.Instance.RaiseDataOutPayload(this, strData);

			return retVal;
		}

		public bool DataIn(string strType, string strCompanyId, string strUserDefined, string strData)
		{
			bool retVal = true;

			var adapter = ProcessorFactory.Create(strType);

			if (adapter != null)
			{
				retVal = adapter.DataIn(strType, strCompanyId, strUserDefined, strData);
			}
			else
			{
				retVal = true;
			}

			SyncData.Instance.RaiseDataInPayload(this, strData);

			return retVal;
		}
	}
}
