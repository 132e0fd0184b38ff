/*
 * Maps prenote status and ACH account type codes to enums for XmlSerializer, which reads and
 * writes each member's XmlEnum text rather than its C# member name.
 */
namespace CompanyPrenote {
    using System.Xml.Serialization;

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
    /// Underlying values follow declaration order, not the text. _MinusOne is 0 and the default,
    /// _22 is 1 and _38 is 8, so casting a number taken from a member name picks the wrong member.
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
