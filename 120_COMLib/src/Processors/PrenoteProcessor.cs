/*
 * Generates and reads prenote documents. DataOut writes GeneratePrenoteCount Prenote records, each
 * with a zero amount, fresh GUIDs, today's effective date, status 0 and the configured company,
 * employee and individual fields, nested as root XMLTransport, XMLTransport, XMLTransport,
 * Prenote. DataIn reads Prenote elements directly under the root, raises a status message for each
 * one with a non-blank TransactionGUID, and keeps those IDs in ProcessorState for the next
 * status-update DataOut.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using COMLib.DataTypes;

namespace COMLib.Processors
{
	class PrenoteProcessor : IMeldevikSyncAdapter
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

				// With a count of 0 the result is an empty root element.
				for (int i = 0; i < SyncData.Instance.GeneratePrenoteCount; i++)
				{
					SyncData.Instance.RaiseStatusUpdate(this, String.Format("Generating Prenote for {0}", SyncData.Instance.IndividualName));

					xml.WriteStartElement("XMLTransport");

					xml.WriteStartElement("XMLTransport");

					xml.WriteStartElement("Prenote");

					// Amount is always 0 for a prenote.
					xml.WriteElementString("Amount", Decimal.Zero.ToString());
					xml.WriteElementString("Birthdate", DateTime.Today.AddYears(-30).Date.ToString("MM/dd/yyyy"));
					xml.WriteElementString("HireDate", DateTime.Today.AddYears(-1).Date.ToString("MM/dd/yyyy"));

					xml.WriteElementString("TerminationDate", String.Empty);
					xml.WriteElementString("TransactionGUID", Guid.NewGuid().ToString());
					xml.WriteElementString("TransactionCenterGUID", Guid.NewGuid().ToString());
					xml.WriteElementString("MasterGUID", Guid.NewGuid().ToString());

					xml.WriteElementString("EffectiveDate", DateTime.Today.ToString("yyyy-MM-dd"));

					// Both the company account type and the transaction code are written as 27,
					// the number of LiveCheckingAccountDebit.
					xml.WriteElementString("CompanyDDAccountType", ((byte) ACHAccountType.LiveCheckingAccountDebit).ToString());
					xml.WriteElementString("TransactionCode", ((byte) ACHAccountType.LiveCheckingAccountDebit).ToString());
					xml.WriteElementString("Status", "0");
					xml.WriteElementString("RecordType", "6");
					// DataType is 2 here versus 1 for paychecks, and Status is 0 versus 1.
					xml.WriteElementString("DataType", "2");
					xml.WriteElementString("CompanyAddressLine1", SyncData.Instance.CompanyAddressLine1);
					xml.WriteElementString("CompanyAddressLine2", SyncData.Instance.CompanyAddressLine2);
					xml.WriteElementString("CompanyCity", SyncData.Instance.CompanyCity);
					xml.WriteElementString("CompanyDDAccountNumber", SyncData.Instance.CompanyDDAccountNumber);
					xml.WriteElementString("CompanyDDRoutingNumber", SyncData.Instance.CompanyDDRoutingNumber);
					xml.WriteElementString("CompanyEmail", SyncData.Instance.CompanyEmail);
					xml.WriteElementString("CompanyFEIN", SyncData.Instance.CompanyFEIN);
					xml.WriteElementString("CompanyName", SyncData.Instance.CompanyName);
					xml.WriteElementString("CompanyPhoneNumber", SyncData.Instance.CompanyPhoneNumber);
					xml.WriteElementString("CompanyState", SyncData.Instance.CompanyState);
					xml.WriteElementString("CompanyZip", SyncData.Instance.CompanyZip);
					xml.WriteElementString("EmployeeAddressLine1", SyncData.Instance.EmployeeAddressLine1);
					xml.WriteElementString("EmployeeAddressLine2", SyncData.Instance.EmployeeAddressLine2);
					xml.WriteElementString("EmployeeCity", SyncData.Instance.EmployeeCity);
					xml.WriteElementString("EmployeeState", SyncData.Instance.EmployeeState);
					xml.WriteElementString("EmployeeZip", SyncData.Instance.EmployeeZip);
					xml.WriteElementString("Department", SyncData.Instance.Department);

					// IndividualName is written twice: as Name inside an ExtraneousData wrapper
					// and, further down, as its own element.
					xml.WriteStartElement("ExtraneousData");
					xml.WriteElementString("Name", SyncData.Instance.IndividualName);
					xml.WriteEndElement();

					xml.WriteElementString("IndividualAcctNumber", SyncData.Instance.IndividualAcctNumber);
					xml.WriteElementString("IndividualFirstName", SyncData.Instance.IndividualFirstName);
					xml.WriteElementString("IndividualID", SyncData.Instance.IndividualID);
					xml.WriteElementString("IndividualLastName", SyncData.Instance.IndividualLastName);
					xml.WriteElementString("IndividualMiddleName", SyncData.Instance.IndividualMiddleName);
					xml.WriteElementString("IndividualName", SyncData.Instance.IndividualName);
					// Splits RoutingNumber as the paycheck processor does: a value of 123456789
					// yields 12345678 and check digit 9, and an empty value makes Substring throw.
					xml.WriteElementString("RoutingNumber", SyncData.Instance.RoutingNumber.Substring(0, SyncData.Instance.RoutingNumber.Length - 1));
					xml.WriteElementString("RoutingCheckDigit", SyncData.Instance.RoutingNumber.Last().ToString());
					xml.WriteElementString("SocialSecurityNumber", SyncData.Instance.SocialSecurityNumber);

					// Closes Prenote and then the two per-record XMLTransport elements.
					xml.WriteEndElement();

					xml.WriteEndElement();

					xml.WriteEndElement();
				}

				// Closes the root before WriteEndDocument.
				xml.WriteEndElement();

				xml.WriteEndDocument();

				strData = stringWriter.ToString();
			}

			return true;
		}

		public bool DataIn(string strType, string strCompanyId, string strUserDefined, string strData)
		{
			// Cleared before parsing, so only the latest batch is reported; if LoadXml then
			// throws, the list stays empty.
			ProcessorState.Instance.LastPrenotesReceived.Clear();

			XmlDocument xml = new XmlDocument();
			// A null resolver means LoadXml fetches no external DTD or entity the payload names.
			xml.XmlResolver = null;
			xml.LoadXml(strData);

			// Only Prenote children of the root element match this path; deeper ones are ignored.
			XmlNodeList xmldocs = xml.SelectNodes(@"XMLTransport/Prenote");

			foreach (XmlNode xn in xmldocs)
			{
				string id = string.Empty;

				// Blank IDs are skipped, with no status message and nothing stored.
				id = xn.SelectSingleNode("TransactionGUID").InnerText;
				if (!string.IsNullOrWhiteSpace(id))
				{
					string name = "unknown";
					XmlNode nameNode = xn.SelectSingleNode("IndividualName");
					// A Prenote without IndividualName is reported as unknown.
					if (nameNode != null) name = nameNode.InnerText;

					SyncData.Instance.RaiseStatusUpdate(this, String.Format("Recieved Prenote status update for {0}", name));

					ProcessorState.Instance.LastPrenotesReceived.Add(id);
				}
			}

			return true;
		}
	}
}
