using System.Collections.Generic;
using System.IO;
using System.Xml.Serialization;
using Xunit;

namespace Sage.Exchange.Tests
{
    public class ExchangeXmlTests
    {
        private static T RoundTrip<T>(T value, out string xml)
        {
            var serializer = new XmlSerializer(typeof(T));
            var writer = new StringWriter();
            serializer.Serialize(writer, value);
            xml = writer.ToString();
            return (T)serializer.Deserialize(new StringReader(xml));
        }

        [Fact]
        public void Request_WithPaymentsAndRecurring_RoundTrips()
        {
            var payment = new PaymentType
            {
                Merchant = new MerchantType { MerchantID = "M1", MerchantKey = "K1" },
                TransactionBase = new TransactionBaseType { TransactionID = "T-7", Amount = 12.5, CustomerType = CustomerType.Business, TenderType = TransactionTenderType.Check },
                Recurring = new RecurringType { Schedule = ScheduleType.Quarterly, NonBusinessDay = NonBusinessDayType.After },
                VaultStorage = new VaultStorageType { GUID = "g-1", Service = VaultServiceType.Check }
            };
            var request = new Request_v1 { Payments = new ArrayOfPaymentType { PaymentType = new List<PaymentType> { payment, new PaymentType() } } };

            var back = RoundTrip(request, out var xml);

            Assert.Contains("<Request_v1", xml);
            Assert.Equal(2, back.Payments.Count);
            var p = back.Payments[0];
            Assert.Equal(new object[] { "M1", "T-7", 12.5, CustomerType.Business, TransactionTenderType.Check, ScheduleType.Quarterly, NonBusinessDayType.After, VaultServiceType.Check },
                new object[] { p.Merchant.MerchantID, p.TransactionBase.TransactionID, p.TransactionBase.Amount, p.TransactionBase.CustomerType, p.TransactionBase.TenderType, p.Recurring.Schedule, p.Recurring.NonBusinessDay, p.VaultStorage.Service });
        }

        [Fact]
        public void Response_TransactionResponse_RoundTrips()
        {
            var response = new Response_v1 { PaymentResponses = new ArrayOfPaymentResponseType { PaymentResponseType = new List<PaymentResponseType> {
                new PaymentResponseType { TransactionResponse = new TransactionResponseType { AuthCode = "A1", Amount = 3, TransactionPaymentType = TransactionPaymentType.Check } } } } };

            var back = RoundTrip(response, out var xml);

            var t = back.PaymentResponses[0].TransactionResponse;
            Assert.Equal(("A1", 3.0, TransactionPaymentType.Check), (t.AuthCode, t.Amount, t.TransactionPaymentType));
        }
    }
}
