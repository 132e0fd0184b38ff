/*
 * Reports back the IDs collected by prenote and fee DataIn. DataOut writes one Update element per
 * ID under XMLTransport/ROOT, prenotes first and then fees, each marked SyncedWithPWA Y. DataIn
 * accepts anything and returns true.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;
using COMLib.DataTypes;

namespace COMLib.Processors
{
	class StatusUpdateProcessor : IMeldevikSyncAdapter
	{
		public bool GetVersion(string strType, string strUserDefined, out int lVersion)
		{
			throw new NotImplementedException();
		}

		public bool DataOut(string strType, string strCompanyId, string strUserDefined, out string strData)
		{
			using (StringWriter stringWriter = new StringWriter())
			using (XmlTextWriter xml = new XmlTextWriter(stringWriter))
			{
				xml.WriteStartDocument();

				xml.WriteStartElement("XMLTransport");

				xml.WriteStartElement("ROOT");

				WriteUpdateElements(xml, ProcessorState.Instance.LastPrenotesReceived);

				WriteUpdateElements(xml, ProcessorState.Instance.LastFeesReceived);

				xml.WriteEndElement();

				xml.WriteEndElement();

				xml.WriteEndDocument();

				strData = stringWriter.ToString();
			}

			return true;
		}

		private void WriteUpdateElements(XmlTextWriter xml, List<string> Ids)
		{
			foreach (var id in Ids)
			{
				xml.WriteStartElement("Update");

				xml.WriteElementString("TransactionGUID", id);
				xml.WriteElementString("SyncedWithPWA", "Y");

				xml.WriteEndElement();
			}

			// Emptying the list after writing means each ID is reported once; a second DataOut
			// with no DataIn in between yields an empty ROOT.
			Ids.Clear();
		}

		public bool DataIn(string strType, string strCompanyId, string strUserDefined, string strData)
		{
			return true;
		}
	}
}
