/*
 * Defines one persisted override record per product key. It holds the override code, expiry status
 * and date, three link strings and two last-notified dates. Value equality covers the key, line
 * name, code, status, date and links, but not the notification dates or the XmlIgnore fields. Copy
 * merges one record into another, and ProductOverrides uses the inequality operator to decide
 * whether an existing record needs that merge.
 */
using System;
using System.ComponentModel;
using System.Xml.Serialization;

namespace PelvaNia.AT_AU.Util
{
    [Serializable]
    public class ProductOverride
    {
        public string Key;
        public string OverrideCode { set; get; }
        public string ProductLineName { set; get; }
        public ManagedProductInfo.MnSState ExpiryStatus { set; get; }
        public string linkBusCare { set; get; }
        public string linkChat { set; get; }
        public string linkInvoice { set; get; }
        public string ExpiryDate { set; get; }
        public DateTime LastInvoiceNotfiedDate { set; get; }
        public DateTime LastUpdateAvailNotifedDate { set; get; }
        [XmlIgnore]
        public int NotifyOnly { get; set; }
        [XmlIgnore]
        public int DisplayName { get; set; }
        // indicate whether the key/product exists at the time of scan
        [XmlIgnore]
        public bool keyexists { get; set; }

        public ProductOverride()
        {
            Key = OverrideCode = ProductLineName = linkBusCare = linkChat = linkInvoice = ExpiryDate = string.Empty;
            ExpiryStatus = ManagedProductInfo.MnSState.NotApplicable;
            keyexists = true;
            // Both notification dates start at the same fixed early date that ProductOverrides
            // assigns when a product has no record.
            LastUpdateAvailNotifedDate = LastInvoiceNotfiedDate = new DateTime(1900, 1, 1, 0, 0, 0);
        }
        public ProductOverride(string key, string overridecode, string productlinename, ManagedProductInfo.MnSState expriystatus, DateTime expirydate, string linkbuscare, string linkchat, string linkinvoice)
        {
            Key = key;
            ProductLineName = productlinename;
            OverrideCode = overridecode;
            ExpiryStatus = expriystatus;
            // ExpiryDate is stored as a string built by BindingProduct.PopulateExpiryDate from the
            // status and date, so equality compares that text rather than a DateTime.
            ExpiryDate = BindingProduct.PopulateExpiryDate(expriystatus, expirydate);
            linkBusCare = linkbuscare;
            linkChat = linkchat;
            linkInvoice = linkinvoice;
            keyexists = true;
            LastUpdateAvailNotifedDate = LastInvoiceNotfiedDate = new DateTime(1900, 1, 1, 0, 0, 0);
        }
        public static bool operator ==(ProductOverride po1, ProductOverride po2)
        {
            // The casts to object keep these comparisons from calling this operator recursively.
            // Two nulls are equal, and one null against a record is not.
            if ((object)po1 == (object)po2)
                return true;
            if ((object)po1 == null || (object)po2 == null)
                return false;
            return po1.Equals(po2);
        }
        public static bool operator !=(ProductOverride po1, ProductOverride po2)
        {
            return !(po1 == po2);
        }
        public override bool Equals(object obj)
        {
            if (obj == null)
                return false;
            var p = obj as ProductOverride;
            if ((object)p == null)
                return false;
            return Key == p.Key &&
                ProductLineName == p.ProductLineName &&
                OverrideCode == p.OverrideCode &&
                ExpiryStatus == p.ExpiryStatus &&
                ExpiryDate == p.ExpiryDate &&
                linkBusCare == p.linkBusCare &&
                linkChat == p.linkChat &&
                linkInvoice == p.linkInvoice;
        }
        public override int GetHashCode()
        {
            // Hashing by Key alone is consistent with Equals, because equal records have equal
            // keys. Key must not be null here.
            return Key.GetHashCode();
        }
        public void Copy(ProductOverride po1)
        {
            Key = po1.Key;
            ProductLineName = po1.ProductLineName;
            // An empty incoming code keeps the current one, so a record that has a code is not
            // blanked by an update that carries none.
            if (!string.IsNullOrEmpty(po1.OverrideCode))
                OverrideCode = po1.OverrideCode;
            ExpiryStatus = po1.ExpiryStatus;
            ExpiryDate = po1.ExpiryDate;
            linkBusCare = po1.linkBusCare;
            linkChat = po1.linkChat;
            linkInvoice = po1.linkInvoice;
            LastInvoiceNotfiedDate = po1.LastInvoiceNotfiedDate;
            LastUpdateAvailNotifedDate = po1.LastUpdateAvailNotifedDate;
            keyexists = true;
        }
    }
}
