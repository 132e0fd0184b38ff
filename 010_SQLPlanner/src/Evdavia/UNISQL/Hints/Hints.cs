/*
 * Describes the XML layout of a hints document for XmlSerializer. A <hints> root carries a parser
 * version and a <workertables> list of <table> entries. Each entry is named by its name attribute
 * and may hold join text, filter text and an <addindexes> list of index definitions.
 */
using System.Xml.Serialization;

namespace Evdavia.UNISQL.Hints;

public class AddFilterHint
{
    [XmlText] public string Filter // WHERE Clause
    {
        get;
        set;
    }
}

public class AddIndexHint
{
    [XmlText] public string Index // Index Definition
    {
        get;
        set;
    }
}

public class AddJoinHint
{
    [XmlText] public string Join // Full JOIN SQL
    {
        get;
        set;
    }
}

[XmlRoot("hints")]
public class Hints
{
    [XmlElement("useparserversion")] public ParserVersion UseParserVersion { get; set; }

    /// <summary>
    /// Each entry is written as a &lt;table&gt; element inside one &lt;workertables&gt; wrapper
    /// element.
    /// </summary>
    [XmlArray("workertables")]
    [XmlArrayItem("table")]
    public WorkerTableHint[] Tables { get; set; }
}

public class ParserVersion
{
    [XmlText] public string Version
    {
        get;
        set;
    }
}

public class WorkerTableHint
{
    [XmlAttribute("name")] public string Name { get; set; }

    [XmlElement("addjoin")] public AddJoinHint AddJoin { get; set; }

    [XmlElement("addfilter")] public AddFilterHint AddFilter { get; set; }

    [XmlArray("addindexes")]
    [XmlArrayItem("addindex")]
    public AddIndexHint[] AddIndexes { get; set; }
}
