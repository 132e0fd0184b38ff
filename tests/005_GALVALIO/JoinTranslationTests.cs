using System;
using Xunit;

namespace GALVALIO.Tests
{
    // The container's Source holds the join as the editor persists it; BICore asks the tool for the
    // SQL in the connection's dialect.
    public class JoinTranslationTests
    {
        private const string Join =
            "0:<:>:Customer:<:>:id:<:>:Orders:<:>:cust_id:<:>:100:<:>:100:<:>:1:<:>:3000:<:>:100:<:>:1000:<:>:1000\r\n" +
            "1:<:>:Orders:<:>:id:<:>:Lines:<:>:order_id:<:>:3000:<:>:100:<:>:2:<:>:6000:<:>:100:<:>:1000:<:>:1000";

        [Theory]
        [InlineData(0, "[Customer] INNER JOIN [Orders] ON [Customer].[id] = [Orders].[cust_id] LEFT JOIN [Lines] ON [Orders].[id] = [Lines].[order_id]")]
        [InlineData(1, "Customer, Orders, Lines WHERE Customer.id = Orders.cust_id AND Orders.id *= Lines.order_id")]
        [InlineData(4, "\"Customer\", \"Orders\", \"Lines\" WHERE \"Customer\".\"id\" = \"Orders\".\"cust_id\" AND \"Orders\".\"id\" = \"Lines\".\"order_id\" (+)")]
        [InlineData(8, "{oj Customer INNER JOIN Orders ON Customer.id = Orders.cust_id LEFT OUTER JOIN Lines ON Orders.id = Lines.order_id}")]
        public void PersistedJoinTranslatesToTheDialectsSQL(int sqlStandard, string sql)
        {
            Assert.Equal(sql, new CJoinTool().TranslateToSQL(Join, sqlStandard));
        }

        [Fact]
        public void UnknownDialectIsRefused()
        {
            Assert.Contains("Unsupported SQL Standard", Assert.ThrowsAny<Exception>(() => new CJoinTool().TranslateToSQL(Join, 9)).Message);
        }
    }
}
