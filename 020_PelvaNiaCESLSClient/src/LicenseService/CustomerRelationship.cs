using System.CodeDom.Compiler;
using System.Xml.Serialization;

namespace PelvaNia.CE.SLS.Client.LicenseService {
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1067.0")]
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(Namespace="http://licence.lic.ssdp.sage.com/types")]
    public enum CustomerRelationship {
        
        /// <remarks/>
        Unknown,
        
        /// <remarks/>
        Customer,
        
        /// <remarks/>
        Accountant,
        
        /// <remarks/>
        [System.Xml.Serialization.XmlEnumAttribute("IndependantConsultant ")]
        IndependantConsultant,
        
        /// <remarks/>
        Reseller,
        
        /// <remarks/>
        Partner,
    }
}
