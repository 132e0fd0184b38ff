using System;
using System.IO;
using Schema = FENVELIN.Tests.Repository;

namespace Evdavia.NET.Tests
{
    /// <summary>
    /// A fresh repository (evdavia.svd beside the partner integrator LOAD.INI names) holding two
    /// folders, four reports (one unpublished, one granted to tenant HQ only), two requests and
    /// two tenants.
    /// </summary>
    public sealed class SampleRepository : IDisposable
    {
        public static readonly string Folder = AppDomain.CurrentDomain.BaseDirectory.TrimEnd('/');
        readonly Schema repo = new Schema();

        public SampleRepository()
        {
            foreach (string sql in new[] {
                "INSERT OR REPLACE INTO master (id, security_on) VALUES (1, 0)",
                "INSERT INTO groups (id, name, type) VALUES (1, 'Finance', 'report'), (2, 'Sales', 'report')",
                "INSERT INTO report (id, name, description, published, show_in_pastel, extra_2, extra_3) VALUES (10, 'Balance Sheet', 'Assets', 0, 1, '3', 'GL'), (11, 'Income Statement', 'Profit', 0, 1, '', 'GL'), (12, 'Draft Budget', 'Draft', 1, 1, NULL, NULL), (13, 'Sales by Region', 'Sales', 0, 1, '1', 'AR')",
                "INSERT INTO group_detail (id, group_id, member_id, member_type) VALUES (1, 1, 10, 1), (2, 1, 11, 1), (3, 1, 12, 1), (4, 2, 13, 1)",
                "INSERT INTO tenant (id, code, name) VALUES (1, 'HQ', 'Head Office'), (2, 'BR1', 'Branch One')",
                "INSERT INTO tenant_access (id, tenant_id, object_id, object_type_id) VALUES (1, 1, 13, 6)",
                "INSERT INTO request (id, name, reportid, username, status, timelogged) VALUES (1, 'Month end', 10, 'alice', 0, '2024-01-31 10:00:00'), (2, 'Daily sales', 13, 'bob', 1, '2024-02-01 08:00:00')",
                "INSERT INTO connection_info (id, name) VALUES (1, 'Sage DB')" })
                repo.Scalar(sql);
            File.Copy(repo.File, Path.Combine(Folder, "evdavia.svd"), true);
        }

        public void Dispose() => repo.Dispose();
    }
}
