using System;
using System.Text;
using Evdavia.NET.Security;
using FENVELIN.Tests;
using Xunit;

namespace Evdavia.NET.Security.Tests
{
    public class SecurityManagerTests
    {
        [Fact]
        public void TenantRolesAndUsersAreCreatedListedAndDeleted()
        {
            using (var repo = new Repository())
            {
                var sm = new SecurityManager(repo.ConnectionString);
                sm.EnsureTenant("T1");
                Assert.Equal("Administrators,Users", repo.Scalar("select group_concat(r.name) from role r join tenant_roles tr on tr.role_id = r.id join tenant t on t.id = tr.tenant_id where t.code = 'T1' order by r.id"));

                long alice = sm.CreateUser("alice", "Users", "pw", "T1");
                long bob = sm.CreateUser("bob", "Administrators", "", "T1");
                Assert.True(alice > 0 && bob > alice);
                Assert.Equal("Users - alice", repo.Scalar("select name from role_assign where accesor_id = " + alice));
                Assert.Equal(new[] { "alice", "bob" }, sm.GetUserNames("T1"));

                sm.DeleteUser("alice", "T1");
                Assert.Equal(new[] { "bob" }, sm.GetUserNames("T1"));
                Assert.Equal(0L, Convert.ToInt64(repo.Scalar("select count(*) from role_assign where accesor_id = " + alice)));
                Assert.Equal(0L, Convert.ToInt64(repo.Scalar("select count(*) from tenant_accesors where accesor_id = " + alice)));
            }
        }

        [Fact]
        public void ExistingNamesCountOnlyWithinTheTenant()
        {
            using (var repo = new Repository())
            {
                var sm = new SecurityManager(repo.ConnectionString);
                sm.EnsureTenant("T1");
                sm.EnsureTenant("T1");
                sm.EnsureTenant("T2");
                Assert.Equal(2L, Convert.ToInt64(repo.Scalar("select count(*) from tenant")));
                Assert.Equal(4L, Convert.ToInt64(repo.Scalar("select count(*) from role")));

                Assert.True(sm.CreateUser("carol", "Users", "", "T1") > 0);
                Assert.Equal(-1L, sm.CreateUser("carol", "Users", "", "T1"));
                Assert.True(sm.CreateUser("carol", "Users", "", "T2") > 0);
                Assert.Equal(-1L, sm.CreateUser("carol", "Users"));
                Assert.Equal(new[] { "carol", "carol" }, sm.GetUserNames());
            }
        }

        [Fact]
        public void ATenantWithoutUsersListsNoneAfterAnotherTenant()
        {
            using (var repo = new Repository())
            {
                var sm = new SecurityManager(repo.ConnectionString);
                sm.EnsureTenant("T1");
                sm.EnsureTenant("T2");
                sm.CreateUser("erin", "Users", "", "T1");
                Assert.Equal(new[] { "erin" }, sm.GetUserNames("T1"));
                Assert.Empty(sm.GetUserNames("T2"));
            }
        }

        [Fact]
        public void UserWithUnknownRoleIsCreatedWithoutAssignment()
        {
            using (var repo = new Repository())
            {
                long id = new SecurityManager(repo.ConnectionString).CreateUser("dave", "Nobody");
                Assert.True(id > 0);
                Assert.Equal(0L, Convert.ToInt64(repo.Scalar("select count(*) from role_assign")));
            }
        }

        [Fact]
        public void ManyTenantUsersAreListedThroughOneInList()
        {
            using (var repo = new Repository())
            {
                var sm = new SecurityManager(repo.ConnectionString);
                sm.EnsureTenant("BIG");
                var sql = new StringBuilder();
                for (int i = 1; i <= 251; i++)
                    sql.Append($"insert into accesor (id, name) values ({i}, 'u{i}');insert into tenant_accesors (tenant_id, accesor_id) values (1, {i});");
                sql.Append("insert into accesor (id, name) values (900, 'outsider')");
                var data = new FENVELIN.CData(repo.ConnectionString);
                foreach (string stmt in sql.ToString().Split(';')) data.ExecTransaction(stmt);
                Assert.Equal(251, sm.GetUserNames("BIG").Length);
                Assert.Equal(252, sm.GetUserNames().Length);
            }
        }

        [Fact]
        public void RolesNeedARepository()
        {
            Assert.Equal("Repository Path Not Set", Assert.Throws<Exception>(() => new SecurityManager("").CreateDefaultRoleRecords(1)).Message);
        }
    }
}
