using System;
using BICore;
using Xunit;

public class SQLPlannerTests
{
    // A connection whose type is a MAS 90 one runs the query tool's SQL through the SQL planner:
    // CSQLPlanner hands it to the .NET 4 bridge, which runs it in ALUNISQL's engine.
    [Fact]
    public void QueryToolRunsAJoinWithGroupingThroughThePlanner()
    {
        using (var repo = QueryToolTests.Start())
        {
            repo.Scalar("UPDATE connection_type SET name = 'MAS 90 (SQLite)' WHERE id = 1");
            foreach (string sql in new[] { "INSERT INTO account_dim VALUES ('1000', 'Asset')", "INSERT INTO account_dim VALUES ('1100', 'Asset')", "INSERT INTO account_dim VALUES ('4000', 'Income')",
                "INSERT INTO general_ledger_fact (account_code, act_closing) VALUES ('1000', 100)", "INSERT INTO general_ledger_fact (account_code, act_closing) VALUES ('1100', 50)",
                "INSERT INTO general_ledger_fact (account_code, act_closing) VALUES ('4000', -300)" })
                repo.Scalar(sql);
            var r = QueryToolTests.Query("SELECT account_dim.account_type, SUM(general_ledger_fact.act_closing) AS closing FROM general_ledger_fact INNER JOIN account_dim ON general_ledger_fact.account_code = account_dim.account_code GROUP BY account_dim.account_type ORDER BY account_dim.account_type");
            // The engine's progress window is the only other window: no error is shown.
            Assert.Equal("  Executing via Universal Query Engine|Initialising custom SQL execution", r.told);
            Assert.Equal(2, r.rows);
            Assert.EndsWith("|Asset|150", r.first);
        }
    }
}
