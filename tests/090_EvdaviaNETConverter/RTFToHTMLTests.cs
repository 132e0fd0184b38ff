using System;
using System.Text.RegularExpressions;
using Evdavia.NET.Converter;
using Xunit;

public class RTFToHTMLTests
{
    [Fact]
    public void RichTextBodyBecomesHtmlWithUnspacedParagraphs()
    {
        string rtf = @"{\rtf1\ansi\deff0{\fonttbl{\f0 Arial;}}\f0\fs20 Dear \b Sales\b0 team,\par Totals: 1 234\par}";

        string html = new RTFToHTML().ConvertWithItensoConverter(rtf);

        Assert.Contains("<strong>Sales</strong>", html);
        Assert.Equal(2, Regex.Matches(html, "<p [^>]*margin:0").Count);
        Assert.Contains("Totals: 1 234", html);
    }

    public class Translations
    {
        public string GetResValue(string key, string defaultValue) =>
            key == "ERR_CONVERTING_RTF_TO_HTML" ? "Umwandlungsfehler: {0}" : defaultValue;
    }

    [Theory]
    [InlineData(false, "An error occurred converting Rich Text to HTML. The error was : ")]
    [InlineData(true, "Umwandlungsfehler: ")]
    public void WordConversionWithoutWordReportsTheErrorInTheHostLanguage(bool hostResources, string prefix)
    {
        AppDomain.CurrentDomain.SetData("GlobalResourceForOtherDesignerDLLs", hostResources ? new Translations() : null);
        try
        {
            var ex = Assert.Throws<Exception>(() => new RTFToHTML().Convert(@"{\rtf1 x}"));
            Assert.StartsWith(prefix, ex.Message);
        }
        finally
        {
            AppDomain.CurrentDomain.SetData("GlobalResourceForOtherDesignerDLLs", null);
        }
    }
}
