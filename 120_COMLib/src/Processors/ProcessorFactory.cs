/*
 * Maps a data-type string to a new processor: two status types, two prenote types, paychecks and
 * fees. Any other string throws ArgumentException naming strType, so the method never returns
 * null.
 */
using System;
using COMLib.DataTypes;

namespace COMLib.Processors
{
	//
	// Static factory class to handle creation of the appropriate processor
	//
	public static class ProcessorFactory
	{
		public static IMeldevikSyncAdapter Create(string strType)
		{
			switch (strType)
			{
				case SyncDataTypes.DD_UPDATE_CLIENT_STATUS:
				case SyncDataTypes.DD_UPDATE_STATUS:
					// A new instance per call; the processors keep no fields.
					return new StatusUpdateProcessor();
				case SyncDataTypes.DD_PRENOTE_STATUS:
				case SyncDataTypes.DD_PRENOTES:
					return new PrenoteProcessor();
				case SyncDataTypes.DD_PAYCHECKS:
					return new PaycheckProcessor();
				case SyncDataTypes.DD_FEES_IMPORT:
					return new FeeProcessor();
				default:
					throw new ArgumentException(String.Format("Invalid Type [{0}]", strType), "strType");
			}
		}
	}
}
