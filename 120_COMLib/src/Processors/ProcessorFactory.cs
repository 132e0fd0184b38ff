using System;
using COMLib.DataTypes;

namespace COMLib.Processors
{
	//
	// Static factory class to handle creation of the appropriate processor
	//
	public static class ProcessorFactory
	{
		/// <summary>
		/// Maps the numeric type strings to processors; an unknown type throws rather than
		/// returning null, so callers never see null here.
		/// </summary>
		public static IMeldevikSyncAdapter Create(string strType)
		{
			switch (strType)
			{
				case "-21020":
				case "-21019":
					return new StatusUpdateProcessor();
				case "-21013":
				case "-21012":
					return new PrenoteProcessor();
				case "-21014":
					return new PaycheckProcessor();
				case "-21017":
					return new FeeProcessor();
				default:
					throw new ArgumentException(String.Format("Invalid Type [{0}]", strType), "strType");
			}
		}
	}
}
