using FENVELIN.Tests;
using System;
using System.Collections.Generic;
using System.IO;
using PLLIB;
using Xunit;

namespace PLSERIAL.Tests
{
    // The library keeps the first connection it is given, so all tests share one metabase.
    public static class Metabase
    {
        public static readonly Repository Repo = Setup();

        static Repository Setup()
        {
            var repo = new Repository();
            repo.Scalar("INSERT INTO company (id, name, serial_number, licences, std_licenses, pr1_licenses, web_licenses, oth1_licenses) VALUES (1, 'Acme Ltd', 'SN-100', 4, 2, 1, 1, 0)");
            repo.Scalar("INSERT INTO licence (id, name, lic_type) VALUES (1, 'WS-ADMIN', 0)");
            repo.Scalar("INSERT INTO licence (id, name, lic_type) VALUES (2, 'WS-VIEW', 1)");
            return repo;
        }
    }

    public class PLCompanyTests
    {
        readonly Repository repo = Metabase.Repo;

        static PLCompany Open(string ini = "")
        {
            var company = new PLCompany();
            var snap = (ISnapDetails)company;
            snap.ConnectionString = Metabase.Repo.ConnectionString;
            snap.INIFile = ini;
            ((IBrowsable)company).Refresh();
            return company;
        }

        static IBrowsable Licence(IBrowsable company, string name)
        {
            IBrowsable child = company.Children;
            child.Refresh();
            for (child.MoveFirst(); !child.EOF; child.MoveNext())
                if (child.Name == name) return child;
            return null;
        }

        [Fact]
        public void CompanyIsReadFromTheMetabaseWithItsLicencesAndFreeSeats()
        {
            var company = Open();
            var browse = (IBrowsable)company;
            Assert.Equal("Acme Ltd", browse.Name);
            Assert.Equal(1, browse.ID);

            var names = new List<string>();
            IBrowsable child = browse.Children;
            child.Refresh();
            for (child.MoveFirst(); !child.EOF; child.MoveNext()) names.Add(child.Name);
            Assert.Contains("WS-ADMIN", names);
            Assert.Contains("WS-VIEW", names);
            Assert.Same(company, child.Parent);

            // Two ADM seats with one used, one PR1 seat used, one WEB seat free, no RMG seats.
            Assert.Equal(1, company.AvlblStdLicCount);
            Assert.Equal(0, company.AvlblPR1LicCount);
            Assert.Equal(1, company.AvlblWebLicCount);
            Assert.Equal(0, company.AvlblRMNGLicCount);
            Assert.True(company.AvlblLicCount >= 1);
        }

        [Fact]
        public void ChangingALicenceToATypeWithoutFreeSeatsIsRefused()
        {
            var company = Open();
            var lic = (IEditable)Licence(company, "WS-ADMIN");
            var fields = lic.EditFields;
            var type = (Cfield)fields["lic_type"];
            type.Value = (int)PLLicence.eLicenseType.ePR1License;
            var only = new Microsoft.VisualBasic.Collection();
            only.Add(type, "lic_type");
            var ex = Assert.ThrowsAny<Exception>(() => lic.Update(only));
            Assert.Contains("WS-ADMIN", ex.Message);
            Assert.Equal(0L, Convert.ToInt64(repo.Scalar("SELECT lic_type FROM licence WHERE name = 'WS-ADMIN'")));
        }

        [Fact]
        public void ForceUpdateWritesTheTriggerIntoTheCompanysIniFile()
        {
            string ini = Path.Combine(Path.GetTempPath(), "company-" + Guid.NewGuid().ToString("N") + ".ini");
            try
            {
                var company = Open(ini);
                Assert.Equal(ini, company.INIFile);
                ((PLLicence)Licence(company, "WS-VIEW")).ForceUpdate();
                Assert.Contains("WS-VIEW=FORCE", File.ReadAllText(ini));
                Assert.Contains("[Trigger]", File.ReadAllText(ini));
            }
            finally { File.Delete(ini); }
        }
    }
}
