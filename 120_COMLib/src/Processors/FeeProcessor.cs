/*
 * Reads an incoming fee document. Each Fee element directly under the XMLTransport root reports
 * its Amount as a status message, and its non-blank TransactionCenterGUID is kept for the next
 * status-update DataOut. Only DataIn is implemented.
 */
using System;
using System.Xml;
using COMLib.DataTypes;

namespace COMLib.Processors
{
	public class FeeProcessor : IMeldevikSyncAdapter
	{
		public bool GetVersion(string strType, string strUserDefined, out int lVersion)
		{
			throw new NotImplementedException();
		}

		public bool DataOut(string strType, string strCompanyId, string strUserDefined, out string strData)
		{
			throw new NotImplementedException();
		}

		public bool DataIn(string strType, string strCompanyId, string strUserDefined, string strData)
		{
			// Cleared first, so only the latest fee batch is reported.
			ProcessorState.Instance.LastFeesReceived.Clear();

			XmlDocument xml = new XmlDocument();
			// A null resolver stops LoadXml from fetching external DTDs or entities.
			xml.XmlResolver = null;
			xml.LoadXml(strData);

			XmlNodeList xmldocs = xml.SelectNodes(@"XMLTransport/Fee");

			foreach (XmlNode xn in xmldocs)
			{
				string amount = "unknown";
				XmlNode nameNode = xn.SelectSingleNode("Amount");
				if (nameNode != null) amount = nameNode.InnerText;

				SyncData.Instance.RaiseStatusUpdate(this, string.Format("Recieved fee for {0}", amount));

				string tx_center_id = xn.SelectSingleNode("TransactionCenterGUID").InnerText;
				if (!string.IsNullOrWhiteSpace(tx_center_id))
				{
					ProcessorState.Instance.LastFeesReceived.Add(tx_center_id);
				}
			}

			return true;
		}
	}
}
