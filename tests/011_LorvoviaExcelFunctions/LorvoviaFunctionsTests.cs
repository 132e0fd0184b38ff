using System.Collections.Generic;
using System.Linq;
using Lorvovia.ExcelFunctions;
using ValmeVex.Data.MemoryDB;
using ValmeVex.Diagnostics;
using ValmeVex.ExcelFunctions;
using Xunit;

public class LorvoviaFunctionsTests
{
    class FixedMemory : IMemoryInfo { public long GetPercentageOfMaxRamUsed() => 0; }

    // The report database as the add-in fills it from the workbook's Accounts and AccountTypes sheets.
    static Database Ledger()
    {
        var db = new Database(new FixedMemory());
        var acc = db.AddTable("Accounts", new[] { "CompanyCode", "AccountKey", "Account", "AccountDesc", "AccountCategoryDesc", "AccountGroupDesc", "AccountType" },
            Enumerable.Repeat(typeof(string), 7).ToArray());
        acc.AddRow(new object[] { "01", "K1", "1000-00", "Cash", "Current", "Assets", "T1" });
        acc.AddRow(new object[] { "01", "K2", "4000-00", "Sales", "Income", "Revenue", "T2" });
        acc.AddRow(new object[] { "02", "K1", "1000-00", "Cash B", "Current", "Assets", "T1" });
        var types = db.AddTable("AccountTypes", new[] { "CompanyCode", "AccountType", "AccountTypeDesc" }, Enumerable.Repeat(typeof(string), 3).ToArray());
        types.AddRow(new object[] { "01", "T1", "Asset" });
        types.AddRow(new object[] { "01", "T2", "Income" });
        return db;
    }

    [Fact]
    public void MissingAccountDetailsJoinTheAccountTypeOfTheSameCompany()
    {
        IMissingAccountsConfiguration cfg = new LorvoviaFunctions();
        var rs = cfg.GetMissingAccountDetails(Ledger(), new List<UniqueAccountId>
        {
            new UniqueAccountId { Company = "01", AccountKey = "K2" },
            new UniqueAccountId { Company = "02", AccountKey = "K1" },
        });
        // Keys and companies filter apart, so 01's K1 comes along with 02's; company 02 has no
        // account types, so the inner join drops its account.
        Assert.Equal(new[] { "Company Code", "Account", "Account Description", "Account Category", "Account Group", "Account Type" }, rs.ColumnNames);
        Assert.Equal(new[] { "01|1000-00|Asset", "01|4000-00|Income" },
            rs.Rows.Select(r => r.Values[0] + "|" + r.Values[1] + "|" + r.Values[5]).OrderBy(x => x).ToArray());
    }

    [Fact]
    public void AttributeFiltersBecomeColumnValuePairsInFixedOrder()
    {
        Assert.Null(LorvoviaFunctions.GetAttributesArray("", null, "", "", "", "", ""));
        Assert.Equal(new object[] { "AccountCategory", "C1", "AccountType", "T", "RollupCode4", "R" },
            LorvoviaFunctions.GetAttributesArray("C1", "", "T", "", "", "", "R"));
    }
}
