using System;
using System.IO;
using Evdavia.NET.Publishing;
using Evdavia.NET.Publishing.Interfaces;
using Xunit;

public class PublishingTests : IDisposable
{
    readonly string dir = Path.Combine(Path.GetTempPath(), "rul" + Guid.NewGuid().ToString("N"));

    public void Dispose() { if (Directory.Exists(dir)) Directory.Delete(dir, true); }

    PublishingDirective MakeDirective(string to)
    {
        var d = new PublishingDirective();
        d.EmaileDirective.To = to;
        d.EmaileDirective.Subject = "Sales for [A1]";
        d.EmaileDirective.isEnabled = true;
        d.EmaileDirective.FileDetails.Format = new eFileFormatInfo(eFileFormat.xlsx);
        d.EmaileDirective.FileDetails.Formulas = new eFileFormulasInfo(eFileFormulas.Yes);
        d.DirectoryDirective.Location = @"C:\Reports";
        d.DirectoryDirective.isEnabled = true;
        d.FTPDirective.Server = "ftp.example.test";
        d.FTPDirective.Username = "uploader";
        d.FTPDirective.Password = "s3cret!";
        ((FTPDirective)d.FTPDirective).PortNumber = 2121;
        return d;
    }

    [Fact]
    public void DirectiveSavedAsRulFileLoadsBackAllThreeParts()
    {
        var manager = new PublishingDirectivesManager(dir);
        string file = dir + @"\Monthly.rul";
        MakeDirective("ceo@example.test").Save(file);

        var back = new PublishingDirective(file);

        Assert.Equal("ceo@example.test", back.EmaileDirective.To);
        Assert.True(back.EmaileDirective.isEnabled);
        Assert.Equal(eFileFormat.Excel2007, back.EmaileDirective.FileDetails.Format.fileFormat);
        Assert.Equal(eFileFormulas.PreserveFormulas, back.EmaileDirective.FileDetails.Formulas.fileFormulas);
        Assert.Equal(@"C:\Reports", back.DirectoryDirective.Location);
        Assert.Equal("uploader", back.FTPDirective.Username);
        Assert.Equal("s3cret!", back.FTPDirective.Password);
        Assert.Equal(2121, ((FTPDirective)back.FTPDirective).PortNumber);
        Assert.DoesNotContain("s3cret!", File.ReadAllText(manager.FileList()[0]));
    }

    [Theory]
    [InlineData("Monthly")]
    [InlineData("Monthly.rul")]
    public void ManagerListsRenamesAndDeletesDirectives(string name)
    {
        var manager = new PublishingDirectivesManager(dir);
        MakeDirective("a@example.test").Save(dir + @"\Monthly.rul");
        MakeDirective("b@example.test").Save(dir + @"\Weekly.rul");
        Assert.Equal(2, manager.FileList().Length);

        manager.RenameDirective(name, "Quarterly");
        Assert.True(File.Exists(Path.Combine(dir, "Quarterly.rul")));
        Assert.False(File.Exists(Path.Combine(dir, "Monthly.rul")));
        Assert.Contains(manager.getAllEmailDirectives(), m => m.To == "a@example.test");

        manager.DeleteDirective("Weekly");
        Assert.Single(manager.FileList());
    }

    [Fact]
    public void RenamingOrDeletingAMissingDirectiveSaysTheFileDoesNotExist()
    {
        var manager = new PublishingDirectivesManager(dir);
        Assert.Contains("does not exist", Assert.Throws<Exception>(() => manager.RenameDirective("Nothing", "Other")).Message);
        Assert.Contains("does not exist", Assert.Throws<Exception>(() => manager.DeleteDirective("Nothing")).Message);
    }

    [Fact]
    public void EmailSettingsAreSavedWithThePasswordScrambledAndReadBack()
    {
        string file = EmailSettings.GetFilePath();
        string before = File.Exists(file) ? File.ReadAllText(file) : null;
        try
        {
            var es = new EmailSettings();
            es.SMTPOutgoingMailServer = "smtp.example.test";
            es.SMTPLogonUserName = "mailer";
            es.SMTPPassword = "Pa55;word";
            es.PortNumber = 587;
            es._MailServerOption = EmailSettings.MailServerOption.Office365;
            es.Save();
            Assert.DoesNotContain("Pa55;word", File.ReadAllText(file));

            var back = new EmailSettings("");
            Assert.Equal("Pa55;word", back.SMTPPassword);
            Assert.Equal("smtp.example.test", back.SMTPOutgoingMailServer);
            Assert.Equal(587, back.PortNumber);
            Assert.Equal(EmailSettings.MailServerOption.OFFICE365, back._MailServerOption);
        }
        finally
        {
            if (before == null) File.Delete(file); else File.WriteAllText(file, before);
        }
    }

    [Fact]
    public void SettingsWrittenWithoutADefinitionVersionReadTheOlderScrambledForm()
    {
        var old = new EmailSettings { DefinitionVersion = "1" };
        old.SMTPPassword = "legacy-pw";
        string xml = ObjectSerializer.Serialize(old, typeof(EmailSettings));
        xml = xml.Replace("<DefinitionVersion>1</DefinitionVersion>", "");

        var back = (EmailSettings)ObjectSerializer.Deserialize(xml, typeof(EmailSettings));

        Assert.Equal("1", back.DefinitionVersion);
        Assert.Equal("legacy-pw", back.SMTPPassword);
    }
}
