/*
 * Declares the enums PRTransaction in this namespace uses. XmlSerializer writes each member's
 * XmlEnum text, so a PrenoteStatus of _3 appears as "3", and reading text outside these names
 * fails.
 */
namespace XMLTransport {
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

    [System.SerializableAttribute()]
    public enum ACHAccountType {
        [XmlEnumAttribute(Name="-1")]
        _MinusOne,

        /// <summary>
        /// "-2" sits second, so every later member's underlying value is one past its position in
        /// the text list: _22 holds 2 and _38 holds 9. Code that casts integers must go by the
        /// member, not the number in its name.
        /// </summary>
        [XmlEnumAttribute(Name="-2")]
        _MinusTwo,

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
