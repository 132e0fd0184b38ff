using System.Collections.Generic;
using System.Xml.Serialization;

namespace Sage.Sync.Meldevik.Xml
{
    /// <summary>
    /// The outcome of one service call, exchanged as XML text. Status holds a ResultStatus and
    /// Severity a ResultSeverity value; the helpers in ExtensionMethods read and add to it.
    /// </summary>
    [XmlRoot("ResultInfo")]
    public class ResultInfo
    {
        public int Status { get; set; }

        public int Severity { get; set; }

        [XmlArray("Errors")]
        [XmlArrayItem("Error")]
        public List<Error> Errors { get; set; } = new List<Error>();
    }

    /// <summary>
    /// One error of a ResultInfo, from the service or from this client ("Client" source).
    /// </summary>
    public class Error
    {
        public string ErrorId { get; set; }
        public string ErrorDescription { get; set; }
        public string CallStack { get; set; }
        public string Source { get; set; }
    }
}
