using System;
using System.Data.Odbc;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using Crystal.Utility;
using RenteTo.Reporting;
using Xunit;

public class ReportTests : IDisposable
{
    readonly string _dir = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
    readonly Report _report = new Report();

    // The report connects through ODBC data sources (the code keeps "Database" for the company
    // database), so each test names its databases in an odbc.ini of its own.
    public ReportTests()
    {
        Directory.CreateDirectory(_dir);
        Environment.SetEnvironmentVariable("ODBCINI", Path.Combine(_dir, "odbc.ini"));
    }

    public void Dispose()
    {
        _report.Dispose();
        Directory.Delete(_dir, true);
    }

    // An ERP database of the data host, as data source name: the customer table under its old or its new name.
    string Database(string name, string table, string nameColumn, params string[] customers)
    {
        string file = Path.Combine(_dir, name + ".db");
        File.AppendAllText(Path.Combine(_dir, "odbc.ini"), $"[{name}]\nDriver=SQLite3\nDatabase={file}\n");
        using (var connection = new OdbcConnection("Driver=SQLite3;Database=" + file))
        {
            connection.Open();
            var command = connection.CreateCommand();
            command.CommandText = $"CREATE TABLE {table} (CustomerNo TEXT, {nameColumn} TEXT, Balance REAL)";
            command.ExecuteNonQuery();
            command.CommandText = $"INSERT INTO {table} VALUES (?, ?, ?)";
            for (int i = 0; i < customers.Length; i++)
            {
                command.Parameters.Clear();
                command.Parameters.AddWithValue("no", "C" + i);
                command.Parameters.AddWithValue("name", customers[i]);
                command.Parameters.AddWithValue("balance", 10.5 * (i + 1));
                command.ExecuteNonQuery();
            }
        }
        return name;
    }

    // A connection string as the host sends it: the secret part encrypted with the report's public key.
    string Connection(string dataSource)
    {
        using (var rsa = new RSACryptoServiceProvider())
        {
            string key = _report.GetPublicKey();
            rsa.ImportCspBlob(Enumerable.Range(0, key.Length / 2).Select(i => Convert.ToByte(key.Substring(i * 2, 2), 16)).ToArray());
            byte[] cipher = rsa.Encrypt(Encoding.GetEncoding(1252).GetBytes("DSN=" + dataSource), false);
            Array.Reverse(cipher);
            return "\nenc:" + string.Concat(cipher.Select(b => b.ToString("X2"))) + "\n;QE_ServerDescription=SOTAMAS90";
        }
    }

    // A customer list: number and name in the details, a title, sorted by balance, highest first.
    string Design(string dataSource)
    {
        _report.AddTable("AR_Customer", Connection(dataSource));
        CrystalSection details = _report.GetSectionByName("Da");
        details.AddFieldObject(_report.GetTableDataField("AR_Customer", "CustomerNo"), 0, 0, 1440, 240);
        details.AddFieldObject(_report.GetTableDataField("AR_Customer", "CustomerName"), 1500, 0, 2880, 240);
        _report.GetSectionByName("PHa").AddTextObject("Customers", 0, 0, 2880, 240);
        _report.AddSort("AR_Customer", "Balance", 1);
        _report.AddFormula("Label", "{AR_Customer.CustomerName}", 0);
        _report.KeywordsInReport = "Customer list";
        string file = Path.Combine(_dir, "customers.rpt");
        _report.SaveAs(file);
        _report.Close();
        return file;
    }

    string ExportCsv()
    {
        string csv = Path.Combine(_dir, "out.csv");
        Assert.Equal(-1, _report.Export(10, 1, csv));
        return File.ReadAllText(csv);
    }

    [Fact]
    public void DesignIsLoadedConnectedAndExportedToCsv()
    {
        string file = Design(Database("Old", "AR_Customer", "CustomerName", "Old Ltd"));
        string current = Database("Current", "AR_Customer", "CustomerName", "Abel", "Baker", "Cole");

        _report.Load(file);
        _report.SetConnection(Connection(current));

        Assert.Equal("\"C2\",\"Cole\"\r\n\"C1\",\"Baker\"\r\n\"C0\",\"Abel\"\r\n", ExportCsv());
        Assert.Equal("Customer list", _report.KeywordsInReport);
        Assert.Equal("{AR_Customer.CustomerName}", _report.GetFormulaText("Label"));
        Assert.Equal("AR_Customer,", _report.GetDatabaseTableNames());
    }

    [Fact]
    public void ConvertedReportReadsTheNewLayoutAndIsFoundAsConverted()
    {
        string file = Design(Database("Old", "AR_Customer", "CustomerName", "Old Ltd"));
        string current = Database("Current", "AR_Customer2", "Name", "Abel", "Baker");
        string conversion = Path.Combine(_dir, "conversion.ini");
        File.WriteAllText(conversion, "[Tables]\r\nAR_Customer=AR_Customer2\r\n[AR_Customer2]\r\nCustomerName=Name\r\n");

        _report.Load(file);
        _report.ConvertReport(Connection(current), conversion);
        _report.KeywordsInReport = "Converted to version 2024.1";
        _report.SaveAs(file);
        _report.Load(file);

        Assert.Empty(_report.ConversionWarnings);
        Assert.Equal("{AR_Customer2.Name}", _report.GetFormulaText("Label"));
        Assert.Equal("\"C1\",\"Baker\"\r\n\"C0\",\"Abel\"\r\n", ExportCsv());
        Assert.Equal("Converted to version 2024.1", Reports.GetFileKeywords(_dir).Single().Keywords);
    }

    [Fact]
    public void UnsupportedFunctionStopsTheConversionAndClosesTheReport()
    {
        string file = Design(Database("Old", "AR_Customer", "CustomerName", "Old Ltd"));
        string conversion = Path.Combine(_dir, "conversion.ini");
        File.WriteAllText(conversion, "[OtherSettings]\r\nUnsupportedFunctions=FetchStringVar;Label2\r\n");
        _report.Load(file);
        _report.AddFormula("Old", "FetchStringVar(\"PrintGL\")", 1);

        var error = Assert.Throws<InvalidOperationException>(() => _report.ConvertReport(Connection("Old"), conversion));
        Assert.Equal("Formula 'Old' uses the following unsupported functions: FetchStringVar", error.Message);
        Assert.Equal("", _report.GetDatabaseTableNames());
    }

    [Fact]
    public void SqlServerSettingsWithoutCompanyDatabaseAreRefused()
    {
        Database("Old", "AR_Customer", "CustomerName", "Old Ltd");
        var error = Assert.Throws<MissingConnectionSettingException>(() =>
            _report.AddTable("AR_Customer", Connection("Old") + ";ERP System Database=MAS_SYSTEM;ERP System Prefixes=SY_"));
        Assert.Contains("ERP Company Database", error.Message);
    }

    [Fact]
    public void RenamedAreaKeepsItsSettings()
    {
        CrystalArea header = _report.GetArea("RH");
        header.Name = "Title area";
        header.EnableNewPageAfter = -1;
        Assert.Equal(-1, header.EnableNewPageAfter);
    }

    [Theory]
    [InlineData("GHa", "\"GHa\" is not a valid area or section name.")]
    [InlineData("Xa", "\"Xa\" is not a valid area or section name.")]
    public void UnknownSectionIsRefused(string name, string message)
    {
        Assert.StartsWith(message, Assert.Throws<ArgumentException>(() => _report.GetSectionByName(name)).Message);
    }
}
