using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using FENLEVIO;
using Xunit;

// The test host runs with a home folder of its own (see the project). The extractor reads the
// payroll runtime's output from its own folder, named as it names it.
public class ExtractorTests
{
    static readonly string Output = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\Sage_Insight\SourceData\";
    static readonly string Input = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) + @"\Sage_Insight\ReturnData\";

    static Extractor ExtractorFor(string table, string[] lines, bool encrypted = false)
    {
        var extractor = new Extractor("", encrypted, "key-1", "01");
        var bank = new FENLEVIO.Table(table);
        bank.Fields.Add(new Field("CODE"));
        bank.Fields.Add(new Field("DESCRIPTION"));
        extractor.AddTable(bank);
        string file = Output + table + ".return";
        Directory.CreateDirectory(Path.GetDirectoryName(file));
        File.WriteAllLines(file, lines);
        return extractor;
    }

    [Fact]
    public void GetTable_ReadsTheReturnedRowsIntoTypedColumns()
    {
        DataTable table = ExtractorFor("DESC_BANK", new[] { "01|First Bank", "02|Second Bank|SI_EOF" }).GetTable("DESC_BANK");
        Assert.Equal(2, table.Rows.Count);
        Assert.Equal("Second Bank", table.Rows[1]["DESCRIPTION"]);
        Assert.Equal(typeof(string), table.Columns["CODE"].DataType);
    }

    [Fact]
    public void GetTable_DecryptsEachLineWithTheKey()
    {
        var lines = new[] { Functions.Encrypt("07|Branch 7", "key-1"), Functions.Encrypt("08|Branch 8|SI_EOF", "key-1") };
        DataTable table = ExtractorFor("DESC_BRANCH", lines, true).GetTable("DESC_BRANCH");
        Assert.Equal("Branch 8", table.Rows[1]["DESCRIPTION"]);
    }

    [Fact]
    public void GetTable_RefusesRowsOfAnotherWidthAndTablesItDoesNotSupport()
    {
        var extractor = ExtractorFor("DESC_AREA", new[] { "01|North|extra" });
        Assert.Contains("Field count mismatch", Assert.Throws<Exception>(() => extractor.GetTable("DESC_AREA")).Message);

        extractor.AddTable(new FENLEVIO.Table("NOT_A_PAYROLL_TABLE"));
        Assert.False(extractor.IsTableSupported("NOT_A_PAYROLL_TABLE"));
        Assert.Throws<KeyNotFoundException>(() => extractor.GetTable("NOT_A_PAYROLL_TABLE"));
    }

    [Fact]
    public void IsInsightsRunning_NeedsBothMarkerFiles()
    {
        var extractor = new Extractor();
        Directory.CreateDirectory(Path.GetDirectoryName(Input + "VPLIBX.PAY"));
        File.WriteAllText(Input + "VPLIBX.PAY", "");
        File.Delete(Input + "VPLIBX.vix");
        Assert.False(extractor.IsInsightsRunning());
        File.WriteAllText(Input + "VPLIBX.vix", "");
        Assert.True(extractor.IsInsightsRunning());
    }

    [Fact]
    public void SchemaSummaries_EstimateRowSizesFromTheEmbeddedSchema()
    {
        Assert.Equal(new[] { "CODE", "DESCRIPTION" }, Array.ConvertAll(Extractor.GetTableSchema("desc_bank"), c => c.ColumnName));
        Assert.StartsWith("Table [DESC_BANK] requires approx. 100 bytes per row.", Extractor.SummarizeDataBaseTableSchema("DESC_BANK"));
        Assert.Empty(Extractor.GetDataBaseTablesWithPotentialSchemaProblems());
        Assert.Throws<Exception>(() => Extractor.SummarizeDataBaseTableSchema("NO_SUCH_TABLE"));
    }
}
