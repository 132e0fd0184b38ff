using System.Collections.Generic;
using System.Xml.Serialization;

namespace Sage.Sync.Meldevik.Xml
{
    /// <summary>
    /// The sync plan InitializeSync returns: the session's SyncGuid and the steps to run in order.
    /// </summary>
    [XmlRoot("DriverInfo")]
    public class DriverInfo
    {
        public string SyncGuid { get; set; }

        [XmlArray("Drivers")]
        [XmlArrayItem("Driver")]
        public List<Driver> Drivers { get; set; }
    }

    /// <summary>
    /// One sync step: the numeric data Type, whether the client gets ("1") or sends ("2") it, and
    /// the ProgId of the client sync adapter that takes or gives the data.
    /// </summary>
    public class Driver
    {
        public string Action { get; set; }
        public string ProgId { get; set; }
        public string Type { get; set; }
        public string Version { get; set; }
        public string Description { get; set; }

        public override string ToString()
        {
            return string.Format(" [Type={0} Action={1} ProgId={2} Version={3} Description={4}]",
                Type, Action, ProgId, Version, Description);
        }
    }
}
