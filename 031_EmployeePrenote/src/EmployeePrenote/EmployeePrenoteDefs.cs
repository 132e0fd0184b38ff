/*
 * Declares the enums that XmlSerializer uses for prenote status and account type codes. The
 * XmlEnum name on each member is the exact text written to and accepted from XML.
 */
namespace EmployeePrenote {
    using System.Xml.Serialization;

    /// <summary>
    /// Here the text and the underlying value agree, with _0 through _3 holding 0 through 3. An
    /// unassigned field of this type is _0.
    /// </summary>
    [System.SerializableAttribute()]
    public enum PrenoteStatus {
        [XmlEnumAttribute(Name="0")]
        _0,

        [XmlEnumAttribute(Name="1")]
        _1,

        [XmlEnumAttribute(Name="2")]
        _2,

        [XmlEnumAttribute(Name="3")]
        _3,
    }

    /// <summary>
    /// Numeric values run 0 to 8 in declaration order, so _MinusOne (0) is the default and _22 is
    /// 1. Only the XML text matches the number in the name.
    /// </summary>
    [System.SerializableAttribute()]
    public enum ACHAccountType {
        [XmlEnumAttribute(Name="-1")]
        _MinusOne,

        [XmlEnumAttribute(Name="22")]
        _22,

        [XmlEnumAttribute(Name="23")]
        _23,

        [XmlEnumAttribute(Name="27")]
        _27,

        [XmlEnumAttribute(Name="28")]
        _28,

        [XmlEnumAttribute(Name="32")]
        _32,

        [XmlEnumAttribute(Name="33")]
        _33,

        [XmlEnumAttribute(Name="37")]
        _37,

        [XmlEnumAttribute(Name="38")]
        _38,
    }

    public struct Declarations {
        public const string SchemaVersion = "";
    }
}
