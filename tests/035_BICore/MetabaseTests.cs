using System;
using System.IO;
using BICore;
using FENVELIN.Tests;
using Microsoft.VisualBasic;
using Xunit;

// Metabase upgrade from update files and the Access-to-SQL Server/SQL CE statement translation,
// on a fresh repository, with the session values the start sets before the integration loads.
public class MetabaseTests
{
    static Repository Start(bool sqlce = false)
    {
        var repo = CoreStart.Start();
        modMain.GSesh.set_Item("SolutionID", 33);
        modMain.GSesh.set_Item("SQLSVD", false);
        modMain.GSesh.set_Item("SQLCESVD", sqlce);
        repo.Scalar("INSERT OR REPLACE INTO master (id, metabase_version) VALUES (1, '7.0.0')");
        return repo;
    }

    static string Folder()
    {
        string dir = Path.Combine(Path.GetTempPath(), "mb-" + Guid.NewGuid().ToString("N"));
        Directory.CreateDirectory(dir);
        return dir;
    }

    // At start the update folder's MB<version>.PUP files newer than the repository's version are
    // applied; an older one is passed over.
    [Fact]
    public void StartAppliesNewerUpdateFilesOnly()
    {
        using (var repo = Start())
        {
            string dir = Folder();
            File.WriteAllText(Path.Combine(dir, "MB6.9.0.PUP"), "SCRIPT_VER_5:CREATE TABLE old_step (id counter)>>UPDATE master SET metabase_version = '6.9.0'");
            File.WriteAllText(Path.Combine(dir, "MB7.1.0.PUP"), "SCRIPT_VER_5:CREATE TABLE new_step (id counter, name text(50))>>INSERT INTO new_step (name) VALUES ('a')>>INSERT INTO new_step (name) VALUES ('b')>>UPDATE master SET metabase_version = '7.1.0'");

            modMetaData.AutoUpgradeMetaBase(dir);

            Assert.Equal("7.1.0", modMetaData.GetMetabaseVersion());
            Assert.Equal(2L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM new_step")));
            Assert.Equal(0L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM sqlite_master WHERE name = 'old_step'")));
            Directory.Delete(dir, true);
        }
    }

    // An update file must be scrambled or carry the script prefix; a failing statement undoes the
    // whole file, which stays at its version.
    [Theory]
    [InlineData("CREATE TABLE half_done (id counter)", "UNSUPPORTED_OLD_METABASE_FORMAT")]
    [InlineData("SCRIPT_VER_5:CREATE TABLE half_done (id counter)>>INSERT INTO no_such_table VALUES (1)", "METABASE_UPDATE_ERROR")]
    public void BadUpdateFileIsRefusedAndLeavesNothing(string script, string error)
    {
        using (var repo = Start())
        {
            string file = Path.Combine(Folder(), "MB7.5.0.PUP");
            File.WriteAllText(file, script);
            BICore.CData none = null;

            CoreStart.Raises(error, () => modMain.UpdateMetabase(file, false, false, ref none));

            Assert.False(modMain.UpdateMetabaseNonInteractive(file));
            Assert.Equal(0L, Convert.ToInt64(repo.Scalar("SELECT COUNT(*) FROM sqlite_master WHERE name = 'half_done'")));
            Assert.Equal("7.0.0", modMetaData.GetMetabaseVersion());
            Directory.Delete(Path.GetDirectoryName(file), true);
        }
    }

    // On a SQL CE repository each statement of the file goes through the translator first: the
    // Access date literal is quoted before it reaches the database.
    [Fact]
    public void SqlCeRepositoryRunsTranslatedStatements()
    {
        using (var repo = Start(sqlce: true))
        {
            string file = Path.Combine(Folder(), "MB7.2.0.PUP");
            File.WriteAllText(file, "SCRIPT_VER_5:UPDATE master SET last_newreport_autoimportdate = #2024-01-31#>>UPDATE master SET metabase_version = '7.2.0'");

            Assert.True(modMain.UpdateMetabaseNonInteractive(file));

            Assert.Equal(new DateTime(2024, 1, 31), Convert.ToDateTime(repo.Scalar("SELECT last_newreport_autoimportdate FROM master")));
            Assert.Equal("7.2.0", modMetaData.GetMetabaseVersion());
            Directory.Delete(Path.GetDirectoryName(file), true);
        }
    }

    [Theory]
    [InlineData(false, "CREATE TABLE tblA (id counter CONSTRAINT pk PRIMARY KEY, n long, d date, s string, m memo, b boolean, t text(20), dt_stamp datetime null)",
        "CREATE TABLE tblA (id int not null identity(1,1) constraint pk_tblA PRIMARY KEY, n int, d datetime, s varchar(1000), m text, b tinyint, t varchar(20), dt_stamp datetime null default getdate()) ")]
    [InlineData(true, "CREATE TABLE tblA (id counter, s string, m memo, t text(20))",
        "CREATE TABLE tblA (id int not null identity(1,1), s nvarchar(1000), m ntext, t nvarchar(20)) ")]
    [InlineData(false, "ALTER TABLE tblA ADD COLUMN c currency", "ALTER TABLE tblA add  c money ")]
    [InlineData(false, "ALTER TABLE tblA ALTER COLUMN dt_stamp datetime null", "ALTER TABLE tblA ALTER COLUMN dt_stamp datetime null ")]
    [InlineData(false, "UPDATE tblA SET d = #2020-01-02#, s = 'now() it''s', dt_stamp = Now()", "UPDATE tblA SET d = '2020-01-02', s = 'now() it''s', dt_stamp = getdate() ")]
    [InlineData(false, "#IF# {SELECT COUNT(*) FROM tblA WHERE d = #2020-01-02#} = {0} #THEN# DELETE FROM tblA", "#IF# {SELECT COUNT(*) FROM tblA WHERE d = '2020-01-02'} = {0} #THEN# DELETE FROM tblA ")]
    [InlineData(true, "INSERT INTO tblA (id, s) VALUES (1, \"x\")", "INSERT INTO tblA (id, s) VALUES (1, 'x') ")]
    [InlineData(false, "INSERT INTO tblA (id) VALUES (1)", "INSERT INTO tblA (id) VALUES (1) \r\nif  @@ERROR = 544\r\nbegin\r\nset identity_insert tblA on\r\nINSERT INTO tblA (id) VALUES (1) set identity_insert tblA off\r\nend\r\n")]
    [InlineData(true, "SELECT TOP 1 s FROM tblA", "SELECT TOP(1) s FROM tblA ")]
    [InlineData(false, " \r\n\t", "")]
    public void AccessStatementsTranslate(bool sqlce, string access, string expected)
    {
        using (Start(sqlce))
            Assert.Equal(expected, new CAccesstoSQLTranslator().GetTranslatedStatement(access));
    }

    // A new metadata set is never laid over an existing one (the next step expands the set's
    // cabinet files with the Windows expand tool).
    [Theory]
    [InlineData("EVDAVIA.SVD", "METADATA_ALREADY_EXISTS")]
    [InlineData("TEMPLATES", "TEMPLATES_FOLDER_ALREADY_EXISTS")]
    public void NewMetadataSetRefusesAnExistingOne(string existing, string error)
    {
        using (Start())
        {
            string dir = Folder();
            if (existing.EndsWith(".SVD")) File.WriteAllText(Path.Combine(dir, existing), "");
            else Directory.CreateDirectory(Path.Combine(dir, existing));

            CoreStart.Raises(error, () => modMain.CreateMetaDataSet(dir, Path.Combine(dir, "MetaData.cab"), "", "Test"));

            Directory.Delete(dir, true);
        }
    }
}
