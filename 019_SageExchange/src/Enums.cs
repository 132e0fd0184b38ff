namespace Sage.Exchange
{
    /// <summary>
    /// Payment kinds a batch total is kept for.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "BatchPaymentType")]
    public enum BatchPaymentType { Credit, Check }

    /// <summary>
    /// Who is paying: a single consumer or a business.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "CustomerType")]
    public enum CustomerType { Consumer, Business }

    /// <summary>
    /// What a recurring payment does when its date falls on a non-business day.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "NonBusinessDayType")]
    public enum NonBusinessDayType { That, Before, After }

    /// <summary>
    /// The interval unit of a recurring schedule.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "ScheduleType")]
    public enum ScheduleType { Monthly, Daily, Weekly, BiWeekly, SemiMonthly, Quarterly, SemiAnnually, Annually }

    /// <summary>
    /// The kind of transaction a status query returned.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "TransactionPaymentType")]
    public enum TransactionPaymentType { Credit, Check, Cash }

    /// <summary>
    /// How the card or account was presented.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "TransactionTenderType")]
    public enum TransactionTenderType { Card, Check, Cash }

    /// <summary>
    /// What the vault keeps for a stored payment account.
    /// </summary>
    [System.SerializableAttribute()]
    [System.Xml.Serialization.XmlTypeAttribute(TypeName = "VaultServiceType")]
    public enum VaultServiceType { Card, Check }
}
