using System.IO;
using System.Xml;
using System.Xml.Serialization;
using Xunit;

public class MessageTests
{
    static string Write<T>(T message)
    {
        var sw = new StringWriter();
        new XmlSerializer(typeof(T)).Serialize(sw, message);
        return sw.ToString();
    }

    static T Read<T>(string xml)
    {
        return (T)new XmlSerializer(typeof(T)).Deserialize(new StringReader(xml));
    }

    [Fact]
    public void PrenoteRequest_WritesTwoNestedTransportLevelsAndReadsBack()
    {
        var request = new EmployeePrenote.EmployeePrenoteRequest();
        request.XMLTransport.XMLTransport.Add(new EmployeePrenote.Prenote { IndividualName = "Pat Sample", TransactionCode = EmployeePrenote.ACHAccountType._27 });
        request.XMLTransport.XMLTransport.Add(new EmployeePrenote.Prenote { IndividualName = "Lee Sample" });

        string xml = Write(request);
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        Assert.Equal(2, doc.SelectNodes("XMLTransport/XMLTransport/XMLTransport/Prenote").Count);
        Assert.Equal("27", doc.SelectSingleNode("//Prenote/TransactionCode").InnerText);

        var back = Read<EmployeePrenote.EmployeePrenoteRequest>(xml);
        Assert.Equal(2, back.XMLTransport.XMLTransport.Count);
        Assert.Equal("Lee Sample", back.XMLTransport.XMLTransport[1].IndividualName);
        Assert.Equal(EmployeePrenote.ACHAccountType._27, back.XMLTransport.XMLTransport[0].TransactionCode);
    }

    [Fact]
    public void PrenoteResponse_ReadsPrenotesDirectlyUnderTheRoot()
    {
        var response = Read<EmployeePrenote.EmployeePrenoteResponse>(
            "<XMLTransport><Prenote><IndividualName>Pat</IndividualName><Status>2</Status><TransactionGUID>g1</TransactionGUID></Prenote>" +
            "<Prenote><IndividualName>Lee</IndividualName><Status>3</Status><RejectedReason>Bad account</RejectedReason></Prenote></XMLTransport>");
        Assert.Equal(2, response.Count);
        Assert.Equal("g1", response[0].TransactionGUID);
        Assert.Equal("Bad account", response[1].RejectedReason);
    }

    [Fact]
    public void FeeAndStatusMessages_ReadAndWrite()
    {
        var fee = Read<Fee.FeeResponse>("<XMLTransport><Fee><Amount>1.50</Amount><Description>Monthly</Description><TransactionGUID>f1</TransactionGUID></Fee></XMLTransport>");
        Assert.Equal("1.50", fee.Fee.Amount);
        Assert.Equal("f1", fee.Fee.TransactionGUID);

        var status = new Status.Status();
        status.Update.TransactionGUID = "g1";
        status.Update.SyncedWithPWA = "Y";
        var doc = new XmlDocument();
        doc.LoadXml(Write(status));
        Assert.Equal("Y", doc.SelectSingleNode("ROOT/Update[TransactionGUID='g1']/SyncedWithPWA").InnerText);
    }

    [Fact]
    public void PaycheckTransport_ReadsTransactionsAtTheThirdLevel()
    {
        var transport = Read<XMLTransport.XMLTransportClass>(
            "<XMLTransport><XMLTransport><XMLTransport><PRTransaction><Amount>0.07</Amount></PRTransaction>" +
            "<PRTransaction><Amount>0.42</Amount></PRTransaction></XMLTransport></XMLTransport></XMLTransport>");
        Assert.Equal(2, transport.XMLTransport.XMLTransport.Count);
        Assert.Equal("0.42", transport.XMLTransport.XMLTransport[1].Amount);
    }
}
