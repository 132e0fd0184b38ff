using System;
using System.Collections.Generic;
using System.Xml;
using COMLib.DataTypes;
using Microsoft.VisualBasic;
using Xunit;

public class SyncAdapterTests
{
    // The ERP creates an adapter by its ProgId, as a COM client does.
    static IMeldevikSyncAdapter Create(string progId)
    {
        return (IMeldevikSyncAdapter)Interaction.CreateObject(progId);
    }

    static XmlDocument Load(string xml)
    {
        var doc = new XmlDocument();
        doc.LoadXml(xml);
        return doc;
    }

    [Fact]
    public void DataOut_Prenotes_AreMadeFromTheConfiguredCompanyAndEmployee()
    {
        var payloads = new List<string>();
        EventHandler<string> seen = (s, p) => payloads.Add(p);
        SyncData.Instance.DataOutPayload += seen;
        SyncData.Instance.GeneratePrenoteCount = 2;
        try
        {
            Assert.True(Create("MasBPS.SyncAdapter").DataOut(SyncDataTypes.DD_PRENOTES, "1", "", out string data));
            XmlNodeList prenotes = Load(data).SelectNodes("XMLTransport/XMLTransport/XMLTransport/Prenote");
            Assert.Equal(2, prenotes.Count);
            Assert.Equal("Sample Company", prenotes[0]["CompanyName"].InnerText);
            Assert.Equal("12345678", prenotes[0]["RoutingNumber"].InnerText);
            Assert.Equal("0", prenotes[0]["RoutingCheckDigit"].InnerText);
            Assert.Equal("27", prenotes[1]["TransactionCode"].InnerText);
            Assert.Equal(new[] { data }, payloads);
        }
        finally
        {
            SyncData.Instance.DataOutPayload -= seen;
            SyncData.Instance.GeneratePrenoteCount = 0;
        }
    }

    [Fact]
    public void DataOut_Paychecks_AreDatedByTheConfiguredOffset()
    {
        SyncData.Instance.GeneratePaycheckCount = 2;
        try
        {
            Assert.True(Create("Sage300DirectDeposit.SyncAdapter").DataOut(SyncDataTypes.DD_PAYCHECKS, "1", "", out string data));
            XmlNodeList checks = Load(data).SelectNodes("XMLTransport/XMLTransport/XMLTransport/PRTransaction");
            Assert.Equal(2, checks.Count);
            Assert.Equal(DateTime.Today.AddDays(3).ToString("yyyy-MM-dd"), checks[1]["EffectiveDate"].InnerText);
            Assert.Matches(@"^0\.\d\d$", checks[0]["Amount"].InnerText);
            Assert.Equal("22", checks[0]["TransactionCode"].InnerText);
        }
        finally
        {
            SyncData.Instance.GeneratePaycheckCount = 0;
        }
    }

    [Fact]
    public void DataIn_PrenotesAndFees_AreReportedOnceAsSyncedByTheStatusDataOut()
    {
        var adapter = Create("Sage50Sync.SyncAdapter");
        Assert.True(adapter.DataIn(SyncDataTypes.DD_PRENOTE_STATUS, "1", "",
            "<XMLTransport><Prenote><TransactionGUID>p1</TransactionGUID><IndividualName>Pat</IndividualName></Prenote>" +
            "<Prenote><TransactionGUID> </TransactionGUID></Prenote><Prenote><TransactionGUID>p2</TransactionGUID></Prenote></XMLTransport>"));
        Assert.True(adapter.DataIn(SyncDataTypes.DD_FEES_IMPORT, "1", "",
            "<XMLTransport><Fee><Amount>1.50</Amount><TransactionCenterGUID>f1</TransactionCenterGUID></Fee></XMLTransport>"));

        adapter.DataOut(SyncDataTypes.DD_UPDATE_STATUS, "1", "", out string status);
        XmlNodeList updates = Load(status).SelectNodes("XMLTransport/ROOT/Update[SyncedWithPWA='Y']/TransactionGUID");
        Assert.Equal(new[] { "p1", "p2", "f1" }, new[] { updates[0].InnerText, updates[1].InnerText, updates[2].InnerText });
        Assert.Equal(3, updates.Count);

        adapter.DataOut(SyncDataTypes.DD_UPDATE_CLIENT_STATUS, "1", "", out status);
        Assert.Empty(Load(status).SelectNodes("//Update"));
    }

    [Fact]
    public void DataIn_AFeeWithoutItsTransactionCenterId_Throws()
    {
        Assert.Throws<NullReferenceException>(() => Create("MasBPS.SyncAdapter").DataIn(SyncDataTypes.DD_FEES_IMPORT, "1", "",
            "<XMLTransport><Fee><Amount>1.50</Amount></Fee></XMLTransport>"));
    }

    [Fact]
    public void TypeCodes_UnknownOnesAreRefused()
    {
        var adapter = Create("MasBPS.SyncAdapter");
        Assert.True(adapter.GetVersion(SyncDataTypes.DD_PAYCHECK_STATUS, "", out int version));
        Assert.Equal(1, version);
        // Accepted by GetVersion, but no processor takes it.
        Assert.Throws<ArgumentException>(() => adapter.DataOut(SyncDataTypes.DD_PAYCHECK_STATUS, "1", "", out string data));
        Assert.Throws<Exception>(() => adapter.GetVersion("-1", "", out version));
    }
}
