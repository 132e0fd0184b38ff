using System;
using Evdavia.NET.ExcelStringParser;
using Microsoft.Office.Interop.Excel;
using Xunit;

namespace Evdavia.NET.ExcelStringParser.Tests
{
    public class ParserTests
    {
        private static object MakeBook()
        {
            var app = new Application();
            Workbook wb = app.Workbooks.Add();
            var data = (Worksheet)wb.Worksheets[1];
            data.Name = "Data";
            data.Range["B2"].Value = "Acme Ltd";
            data.Range["C3"].Value = 1250.5;
            data.Range["A5:C5"].Value = new object[,] { { "North", null, "South" } };
            wb.Names.Add("Region", "=Data!$A$5");
            return wb;
        }

        [Fact]
        public void SubstitutesCellValuesFromTheWorkbook()
        {
            object book = MakeBook();
            string result = new Parser().SubStituteExcelValues(
                "Dear [CELLVALUE(Data!B2)], you owe [CELLVALUE(Data!C3)] in [CELLVALUE(Data!A5:C5)] ([CELLVALUE(Data!Region)]).", ref book);
            Assert.Equal("Dear Acme Ltd, you owe 1250.5 in North; South (North).", result);
        }

        [Theory]
        [InlineData("Total: [CELLVALUE(Nowhere!A1)]", "Total: [Invalid Sheet Reference]")]
        [InlineData("Total: [CELLVALUE(A1)]", "Total: [Invalid Sheet Reference]")]
        [InlineData("Total: [CELLVALUE(ActiveSheet!A1)]", "Total: [Invalid Sheet Reference]")]
        [InlineData("Total: [CELLVALUE(Data!NoSuchName)]", "Total: [MISSING RANGE <NoSuchName>]")]
        [InlineData("Total: [CELLVALUE(Data!D9)] end", "Total:  end")]
        [InlineData("No tokens [here]", "No tokens [here]")]
        public void UnusableReferencesGetTheirMarker(string text, string expected)
        {
            object book = MakeBook();
            Assert.Equal(expected, new Parser().SubStituteExcelValues(text, ref book));
        }

        public class Translator
        {
            public string GetResValue(string key, string defaultValue) => "<" + key + ">";
        }

        [Fact]
        public void InvalidSheetTextComesFromTheHostsResourceHandler()
        {
            object book = MakeBook();
            AppDomain.CurrentDomain.SetData("GlobalResourceForOtherDesignerDLLs", new Translator());
            try
            {
                Assert.Equal("x <PARSER_INVALIDSHEETREF>", new Parser().SubStituteExcelValues("x [CELLVALUE(Gone!A1)]", ref book));
            }
            finally
            {
                AppDomain.CurrentDomain.SetData("GlobalResourceForOtherDesignerDLLs", null);
            }
        }
    }
}
