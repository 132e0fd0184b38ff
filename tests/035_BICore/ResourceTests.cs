using System;
using System.IO;
using BICore;
using Xunit;

public class ResourceTests
{
    static readonly string App = AppDomain.CurrentDomain.BaseDirectory;

    // DUMPRES: the label, message, prompt and error tables are written as .dat and .csv files.
    [Fact]
    public void ResourceDumpWritesTheLabelAndErrorTables()
    {
        using (CoreStart.Start())
        {
            string dump = Path.Combine(App, "ResourceDump");
            try
            {
                modCommonResources.DumpAllSystemResources("");
                string labels = File.ReadAllText(Path.Combine(dump, "Labels.dat"));
                Assert.Contains("LABEL,SQL_QUERY_FILE_NAME,", labels);
                Assert.Equal(labels, File.ReadAllText(Path.Combine(dump, "Labels.csv")));
                Assert.Contains("ERROR,NO_DSNS_FOR_FILTER,", File.ReadAllText(Path.Combine(dump, "Errors.dat")));
                Assert.True(File.Exists(Path.Combine(dump, "Prompts.dat")));
            }
            finally { if (Directory.Exists(dump)) Directory.Delete(dump, true); }
        }
    }

    // A language other than the system's loads its tables from BIRES\<language>; what it lacks
    // falls back to the built-in text. Labels fill %1, %2 from their substitutions.
    [Fact]
    public void ALanguagesResourceFileTranslatesCaptionsAndMissingOnesFallBack()
    {
        using (CoreStart.Start())
        {
            string lang = Path.Combine(App, "BIRES", "de");
            Directory.CreateDirectory(lang);
            File.WriteAllText(Path.Combine(lang, "resources.dat"), "TABDESC,COLUMNS,Spalten\r\nTABDESC,FILTERS,Filter\r\n");
            try
            {
                modMain.GResourceManager.LangaugeCode = "de";
                Assert.Equal("Spalten", modGlobalisation.TranslateCaption("Columns", "TABDESC"));
                Assert.Equal("Sort Fields", modGlobalisation.TranslateCaption("Sort Fields", "TABDESC"));
            }
            finally { Directory.Delete(Path.Combine(App, "BIRES"), true); }
            Assert.Equal("Sales : SQL Query - [q.sql]", modIxsaNixAdmin.GLOB.AXLentAdmin.GetLabel("SQL_QUERY_FILE_NAME", "Sales", "q.sql"));
            Assert.Equal("MISSING RESOURCE : NO_SUCH_LABEL", modIxsaNixAdmin.GLOB.AXLentAdmin.GetLabel("NO_SUCH_LABEL"));
        }
    }
}
