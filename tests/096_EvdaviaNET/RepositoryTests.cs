using System;
using System.Linq;
using Evdavia.NET.Interfaces;
using Xunit;

namespace Evdavia.NET.Tests
{
    [Collection("repository")]
    public partial class RepositoryTests : IDisposable
    {
        readonly SampleRepository sample = new SampleRepository();

        public void Dispose() => sample.Dispose();

        static Repository Open(string tenant = "")
        {
            var repo = (Repository)new Application().Repositories[0];
            repo.TenantCode = tenant;
            return repo;
        }

        [Fact]
        public void ListsFoldersReportsRequestsAndTenants()
        {
            Repository repo = Open();
            Assert.Equal(new[] { "Finance", "Sales" }, repo.Folders.Cast<Folder>().Select(f => f.Name));
            Assert.Equal(new[] { "Balance Sheet", "Draft Budget", "Income Statement", "Sales by Region" }, repo.Reports.Cast<Report>().Select(r => r.Name));
            // An empty revision reads as 0, a number as itself.
            Assert.Equal(new long[] { 3, 0, 0, 1 }, repo.Reports.Cast<Report>().Select(r => (long)r.Revision));
            Assert.Equal(new[] { "Month end", "Daily sales" }, repo.Requests.Cast<Request>().Select(r => r.Name));
            Assert.Equal(new[] { "HQ", "BR1" }, repo.Tenants.Cast<Tenant>().Select(t => t.Code));
            Assert.Equal(new[] { "Balance Sheet", "Income Statement" }, repo.Folders.Cast<Folder>().First().PublishedReports.Cast<Report>().Select(r => r.Name));
        }

        [Theory]
        [InlineData("", 3)]
        [InlineData("HQ", 3)]
        [InlineData("BR1", 2)]
        public void PublishedReportsLeaveOutUnpublishedAndOtherTenantsReports(string tenant, int count)
        {
            Assert.Equal(count, Open(tenant).PublishedReports.Count);
        }

        // A tenant made with false keeps its code in the session, where the repository reads it.
        [Fact]
        public void ATenantMadeWithFalseSharesTheSessionsTenantCode()
        {
            Repository repo = Open();
            new Tenant(false).Code = "BR1";
            Assert.Equal("BR1", repo.TenantCode);
        }

        [Fact]
        public void ChangeRequestStatusUpdatesTheQueue()
        {
            Repository repo = Open();
            repo.ChangeRequestStatus(1, eRequestStatus.eCancelled);
            Assert.Equal(eRequestStatus.eCancelled, repo.Requests.Cast<Request>().First().Status);
            repo.User = "bob";
            Assert.Equal(new[] { "Daily sales" }, repo.Requests.Cast<Request>().Select(r => r.Name));
        }

        [Fact]
        public void ImportGoesThroughObvoLorAndChecksItsInputs()
        {
            Repository repo = Open();
            Assert.Equal("The connection [Nowhere] does not exist.", Assert.Throws<Exception>(() => repo.ImportReport("a.alx", "Nowhere", "Finance")).Message);
            string gone = System.IO.Path.Combine(SampleRepository.Folder, "gone.alx");
            Assert.Equal("The file " + gone + " does not exist", Assert.Throws<Exception>(() => repo.ImportReport(gone, "Sage DB", "Finance")).Message);
            string missing = System.IO.Path.Combine(SampleRepository.Folder, "missing.al_");
            Assert.Equal("Cannot find the file " + missing + ".", Assert.Throws<Exception>(() => new ImportFile(missing)).Message);
        }
    }
}
