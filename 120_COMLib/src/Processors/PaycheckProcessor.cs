/*
 * Builds a test paycheck document from SyncData. For GeneratePaycheckCount iterations it writes
 * one PRTransaction record with a random amount, fresh GUIDs, fixed ACH codes and the configured
 * company, employee and individual fields, and it raises a status message for each record. Each
 * record is nested as root XMLTransport, then XMLTransport, XMLTransport, PRTransaction. Only
 * DataOut is implemented.
 */
using System;
using System.IO;
using System.Linq;
using System.Xml;
using COMLib.DataTypes;

namespace COMLib.Processors
{
	public class PaycheckProcessor : IMeldevikSyncAdapter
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
				Random random = new Random();

				xml.WriteStartDocument();

				xml.WriteStartElement("XMLTransport");

				// GeneratePaycheckCount is a uint; with 0 the root stays empty.
				for (int i = 0; i < SyncData.Instance.GeneratePaycheckCount; i++)
				{
					// Next(1, 99) returns 1 to 98 and D2 pads to two digits, so 5 becomes 0.05 and
					// 42 becomes 0.42; amounts range from 0.01 to 0.98.
					var amount = String.Format("0.{0}", random.Next(1, 99).ToString("D2"));

					SyncData.Instance.RaiseStatusUpdate(this, String.Format("Generating Paycheck to {0} for {1}", SyncData.Instance.IndividualName, amount));

					xml.WriteStartElement("XMLTransport");

					xml.WriteStartElement("XMLTransport");

					xml.WriteStartElement("PRTransaction");

					xml.WriteElementString("Amount", amount);
					// Birthdate and HireDate use MM/dd/yyyy, while EffectiveDate below uses
					// yyyy-MM-dd.
					xml.WriteElementString("Birthdate", DateTime.Today.AddYears(-30).Date.ToString("MM/dd/yyyy"));
					xml.WriteElementString("HireDate", DateTime.Today.AddYears(-1).Date.ToString("MM/dd/yyyy"));

					xml.WriteElementString("TerminationDate", string.Empty);
					// Three new GUIDs per record, so no two records share an ID.
					xml.WriteElementString("TransactionGUID", Guid.NewGuid().ToString());
					xml.WriteElementString("TransactionCenterGUID", Guid.NewGuid().ToString());
					xml.WriteElementString("MasterGUID", Guid.NewGuid().ToString());
					// The enum cast to byte writes each code as a number: 22 for the transaction
					// and 27 for the company account.
					xml.WriteElementString("TransactionCode", ((byte) ACHAccountType.LiveCheckingAccountCredit).ToString());
					xml.WriteElementString("CompanyDDAccountType", ((byte) ACHAccountType.LiveCheckingAccountDebit).ToString());
					xml.WriteElementString("Status", "1");
					xml.WriteElementString("SyncedWithPWA", "N");
					xml.WriteElementString("RecordType", "6");
					xml.WriteElementString("DataType", "1");

					xml.WriteElementString("EffectiveDate",
						DateTime.Today.AddDays(SyncData.Instance.OffsetPaycheckDate).ToString("yyyy-MM-dd"));

					xml.WriteElementString("CompanyFEIN", SyncData.Instance.CompanyFEIN);
					xml.WriteElementString("CompanyDDAccountNumber", SyncData.Instance.CompanyDDAccountNumber);
					xml.WriteElementString("CompanyDDRoutingNumber", SyncData.Instance.CompanyDDRoutingNumber);
					xml.WriteElementString("CompanyAddressLine1", SyncData.Instance.CompanyAddressLine1);
					xml.WriteElementString("CompanyAddressLine2", SyncData.Instance.CompanyAddressLine2);
					xml.WriteElementString("CompanyCity", SyncData.Instance.CompanyCity);
					xml.WriteElementString("CompanyState", SyncData.Instance.CompanyState);
					xml.WriteElementString("CompanyZip", SyncData.Instance.CompanyZip);
					xml.WriteElementString("CompanyEmail", SyncData.Instance.CompanyEmail);
					xml.WriteElementString("CompanyName", SyncData.Instance.CompanyName);
					xml.WriteElementString("CompanyPhoneNumber", SyncData.Instance.CompanyPhoneNumber);
					xml.WriteElementString("EmployeeAddressLine1", SyncData.Instance.EmployeeAddressLine1);
					xml.WriteElementString("EmployeeAddressLine2", SyncData.Instance.EmployeeAddressLine2);
					xml.WriteElementString("EmployeeCity", SyncData.Instance.EmployeeCity);
					xml.WriteElementString("EmployeeState", SyncData.Instance.EmployeeState);
					xml.WriteElementString("EmployeeZip", SyncData.Instance.EmployeeZip);
					xml.WriteElementString("Department", SyncData.Instance.Department);
					xml.WriteElementString("IndividualAcctNumber", SyncData.Instance.IndividualAcctNumber);
					xml.WriteElementString("IndividualFirstName", SyncData.Instance.IndividualFirstName);
					xml.WriteElementString("IndividualID", SyncData.Instance.IndividualID);
					xml.WriteElementString("IndividualLastName", SyncData.Instance.IndividualLastName);
					xml.WriteElementString("IndividualMiddleName", SyncData.Instance.IndividualMiddleName);
					xml.WriteElementString("IndividualName", SyncData.Instance.IndividualName);
					// RoutingNumber must have at least one character. All but the last go here and
					// the last goes to RoutingCheckDigit, so 123456789 gives 12345678 and 9.
					xml.WriteElementString("RoutingNumber", SyncData.Instance.RoutingNumber.Substring(0, SyncData.Instance.RoutingNumber.Length - 1));
					xml.WriteElementString("RoutingCheckDigit", SyncData.Instance.RoutingNumber.Last().ToString());
					xml.WriteElementString("SocialSecurityNumber", SyncData.Instance.SocialSecurityNumber);

					// These three calls close PRTransaction and then the two per-record
					// XMLTransport elements, in that order.
					xml.WriteEndElement();

					xml.WriteEndElement();

					xml.WriteEndElement();
				}

				// WriteEndDocument also closes the still-open root XMLTransport.
				xml.WriteEndDocument();

				// The StringWriter now holds the whole document, and its declaration names UTF-16,
				// the writer's encoding.
				strData = stringWriter.ToString();
			}

			return true;
		}

		public bool DataIn(string strType, string strCompanyId, string strUserDefined, string strData)
		{
			throw new NotImplementedException();
		}
	}
}
