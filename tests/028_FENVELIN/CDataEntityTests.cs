using System;
using System.Collections;
using System.Globalization;
using System.Threading;
using Xunit;

namespace FENVELIN.Tests
{
    public class CDataEntityTests
    {
        const string Jet = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=evdavia.svd;";
        const string SqlServer = "Driver=SQLite3;Database=none.db";

        [Fact]
        public void EntityIsInsertedReadUpdatedAndDeletedWithItsAuditTrail()
        {
            using (var repo = new Repository())
            {
                var role = new AuditedRole(repo.ConnectionString) { Name = "Administrators", AccessMode = 2 };
                role.Save();
                new AuditedRole(repo.ConnectionString) { Name = "Users", AccessMode = 1 }.Save();
                Assert.True(role.ID > 0);

                var byId = new AuditedRole(repo.ConnectionString);
                Assert.True(byId.GetByID(role.ID));
                Assert.Equal("Administrators", byId.Name);
                Assert.Equal(2, byId.AccessMode);

                var filter = byId.GetNewFilter();
                filter.AddExpression(null, new CDataEntityProperty("AccessMode"), new CDEExprOperator(CDEExprOperator.Types.Equal), 1);
                ArrayList found = byId.GetListOf(filter, "Name");
                Assert.Equal("Users", Assert.Single(found.ToArray()) is AuditedRole r ? r.Name : null);

                byId.Name = "Admins";
                byId.Save();
                Assert.Equal("Admins", repo.Scalar("select name from role where id = " + role.ID));
                Assert.Equal(3L, Convert.ToInt64(repo.Scalar("select count(*) from dataentityaudit where tbl = 'role' and entity_id = " + role.ID)));
                Assert.Equal("Admins", repo.Scalar("select val_str from dataentityaudit where audit_action = 'U'"));
                Assert.Equal(2L, Convert.ToInt64(repo.Scalar("select val_num from dataentityaudit where fld = 'access_mode' and entity_id = " + role.ID)));

                byId.DeleteCurrent();
                Assert.False(new AuditedRole(repo.ConnectionString).GetByID(role.ID));
                Assert.Equal(1, new AuditedRole(repo.ConnectionString).GetListOf().Count);
            }
        }

        [Fact]
        public void SavingAnInsertedEntityAgainUpdatesItsRowAndAuditsNothingAsNull()
        {
            using (var repo = new Repository())
            {
                var role = new AuditedRole(repo.ConnectionString) { AccessMode = 1 };
                role.Save();
                role.AccessMode = 2;
                role.Save();
                Assert.Equal(1L, Convert.ToInt64(repo.Scalar("select count(*) from role")));
                Assert.Equal(2L, Convert.ToInt64(repo.Scalar("select access_mode from role where id = " + role.ID)));
                Assert.Equal(1L, Convert.ToInt64(repo.Scalar("select count(*) from dataentityaudit where fld = 'name' and val_str is null")));
            }
        }

        [Fact]
        public void UpdateAuditsOnlyTheFieldsThatChanged()
        {
            using (var repo = new Repository())
            {
                var login = new AuditedLogin(repo.ConnectionString) { Name = "anne", Barred = true };
                login.Save();
                login.Name = "anna";
                login.Save();
                Assert.Equal("name", repo.Scalar("select group_concat(fld) from dataentityaudit where audit_action = 'U'"));
            }
        }

        [Fact]
        public void EntityThatClonedARowIsStillInsertedAsANewRow()
        {
            using (var repo = new Repository())
            {
                var admins = new AuditedRole(repo.ConnectionString) { Name = "Administrators", AccessMode = 2 };
                admins.Save();
                var users = new AuditedRole(repo.ConnectionString) { Name = "Users", AccessMode = 1 };
                var copy = (AuditedRole)users.GetNewClonedInstance(admins.ID);
                Assert.Equal("Administrators", copy.Name);
                users.Save();
                Assert.Equal(2L, Convert.ToInt64(repo.Scalar("select count(*) from role")));
                Assert.Equal("Users", repo.Scalar("select name from role where id = " + users.ID));
            }
        }

        [Fact]
        public void SearchArrayMatchesTextByLikeAndSkipsUnsetNumbers()
        {
            using (var repo = new Repository())
            {
                new AuditedRole(repo.ConnectionString) { Name = "Administrators", AccessMode = 2 }.Save();
                new AuditedRole(repo.ConnectionString) { Name = "Auditors", AccessMode = 1 }.Save();
                new AuditedRole(repo.ConnectionString) { Name = "Users", AccessMode = 2 }.Save();
                var search = new object[2, 2] { { "Name", "AccessMode" }, { "A%", -1 } };
                Assert.Equal(2, new AuditedRole(repo.ConnectionString).GetSearchedListOf(search).Count);
                search[1, 1] = 2;
                Assert.Equal(1, new AuditedRole(repo.ConnectionString).GetSearchedListOf(search).Count);
            }
        }

        [Theory]
        [InlineData(SqlServer, "WHERE  name = 'O''Neil'\r\nOR ( access_mode IN (1, 2)\r\nAND  access_mode is null ) \r\nAND  access_mode >= '2024-03-01 13:05:00'")]
        [InlineData(Jet, "WHERE  name = 'O''Neil'\r\nOR ( access_mode IN (1, 2)\r\nAND  IsNull(access_mode) ) \r\nAND  access_mode >= #2024-03-01 13:05:00#")]
        public void FilterWritesTheWhereTextOfItsProvider(string connectionString, string expected)
        {
            var filter = new AuditedRole(connectionString).GetNewFilter();
            filter.AddExpression(null, new CDataEntityProperty("name"), new CDEExprOperator(CDEExprOperator.Types.eEquals), "O'Neil");
            var inner = new CDEExprList();
            inner.AddExpression(null, new CDataEntityProperty("AccessMode"), new CDEExprOperator(CDEExprOperator.Types.In), new ArrayList { 1, 2 });
            inner.AddExpression(new CDEExprJoiner(CDEExprJoiner.Types.eAND), new CDataEntityProperty("AccessMode"), new CDEExprOperator(CDEExprOperator.Types.otIsNull), null);
            filter.AddInnerExpressionList(new CDEExprJoiner(CDEExprJoiner.Types.OR_EXPR), inner);
            filter.AddExpression(new CDEExprJoiner(CDEExprJoiner.Types.And), new CDataEntityProperty("AccessMode"), new CDEExprOperator(CDEExprOperator.Types.eGreaterThanOrEquals), new DateTime(2024, 3, 1, 13, 5, 0));
            Assert.Equal(expected, filter.GetOutput());
        }

        [Fact]
        public void FilterRefusesMalformedExpressions()
        {
            Assert.Throws<Exception>(() => new AuditedRole(SqlServer).GetNewFilter().AddExpression(null, new CDataEntityProperty("Name"), new CDEExprOperator(CDEExprOperator.Types.IsInsideOfList), 1));
            var filter = new AuditedRole(SqlServer).GetNewFilter();
            filter.AddExpression(null, new CDataEntityProperty("Name"), new CDEExprOperator(CDEExprOperator.Types.eIn), new ArrayList { new CDataEntityProperty("Colour") });
            Assert.Throws<Exception>(() => filter.AddExpression(null, new CDataEntityProperty("Name"), new CDEExprOperator(CDEExprOperator.Types.Equal), "x"));
            Assert.Contains("Invalid property name Colour", Assert.Throws<Exception>(() => filter.GetOutput()).Message);
        }

        [Fact]
        public void SqlFormatValWritesLiteralsOfEachFormat()
        {
            var saved = Thread.CurrentThread.CurrentCulture;
            Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
            try
            {
                Assert.Equal("'O''Neil'", CData.SQLFormatVal("O'Neil", CData.SQLFormatEnum.SQLString));
                Assert.Equal("''", CData.SQLFormatVal(null, CData.SQLFormatEnum.eString));
                Assert.Equal("1.5", CData.SQLFormatVal(1.5m, CData.SQLFormatEnum.eNumber));
                Assert.Equal("1,5", CData.SQLFormatVal(1.5m, CData.SQLFormatEnum.eNumber, false));
                Assert.Equal("'2024-03-01'", CData.SQLFormatVal(new DateTime(2024, 3, 1, 13, 5, 0), CData.SQLFormatEnum.eDateOnly));
                Assert.Equal("'13:05:00'", CData.SQLFormatVal(new DateTime(2024, 3, 1, 13, 5, 0), CData.SQLFormatEnum.eTime));
                Assert.Equal("'12'", CData.SQLFormatVal("12", CData.SQLFormatEnum.eDigits));
                Assert.Equal("'0'", CData.SQLFormatVal("twelve", CData.SQLFormatEnum.eDigits));
                Assert.Equal("'2.25'", CData.SQLFormatVal(2.25m, CData.SQLFormatEnum.eDecimal));
            }
            finally { Thread.CurrentThread.CurrentCulture = saved; }
        }
    }
}
