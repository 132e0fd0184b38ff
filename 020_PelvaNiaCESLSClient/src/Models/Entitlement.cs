using System;
using System.Collections.Generic;
using System.Xml.Serialization;

namespace PelvaNia.CE.SLS.Client.Models
{
    /// <summary>The signed document the service delivers: the entitlement and its XML signature.</summary>
    [XmlRoot("SignedEntitlement")]
    public class SignedEntitlement
    {
        public Entitlement Entitlement { get; set; }
    }

    /// <summary>What a customer is entitled to under one serial number.</summary>
    public class Entitlement
    {
        public string CustomerID { get; set; }
        public string SerialNumber { get; set; }
        public DateTime ExpiryDate { get; set; }
        [XmlArrayItem("Property")]
        public List<Property> Properties { get; set; }
    }

    public class Property
    {
        public string Name { get; set; }
        public string Value { get; set; }
    }
}
