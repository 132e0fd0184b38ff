using Excel = Microsoft.Office.Interop.Excel;
using Xunit;

namespace PLDRILL.Tests
{
    // The Add Accounts wizard lists the source accounts that the report sheet lacks.
    public class AddAccountsTests
    {
        [Fact]
        public void AccountsBelowTheRowCountOfTheUsedRangeAreListed()
        {
            var app = new Excel.Application();
            var book = app.Workbooks.Add();
            var report = (Excel.Worksheet)book.Worksheets[1];
            var lookup = (Excel.Worksheet)book.Worksheets.Add();
            // the lookup list starts on row 3, under two empty rows
            string[] codes = { "1000", "2000", "3000", "4000" };
            for (int i = 0; i < codes.Length; i++) lookup.Cells[3 + i, 1].Value = codes[i];
            report.Cells[1, 1].Value = "1000";
            report.Cells[2, 1].Value = "2000";

            object src = lookup, tgt = report, rows = null;
            var missing = (object[,])modAddAccounts.GetMissingList(ref src, ref tgt, 1, 1, 1, 1, ref rows, new object[] { "" }, 1, false, 0);

            Assert.NotNull(missing);
            Assert.Equal(new object[] { "3000", "4000" }, new[] { missing[0, 0], missing[0, 1] });
            Assert.Equal(new object[] { 5, 6 }, new[] { missing[1, 0], missing[1, 1] });
        }

        [Fact]
        public void WithoutATypeColumnTheAccountTypeFiltersNothing()
        {
            var app = new Excel.Application();
            var book = app.Workbooks.Add();
            var report = (Excel.Worksheet)book.Worksheets[1];
            var lookup = (Excel.Worksheet)book.Worksheets.Add();
            lookup.Cells[1, 1].Value = "1000";
            lookup.Cells[2, 1].Value = "2000";
            report.Cells[1, 1].Value = "1000";

            object src = lookup, tgt = report, rows = null;
            var missing = (object[,])modAddAccounts.GetMissingList(ref src, ref tgt, 1, 1, 1, 1, ref rows, new object[] { "" }, 1, false, 1);

            Assert.Equal("2000", missing[0, 0]);
        }
    }
}
