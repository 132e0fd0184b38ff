/*
 * Holds serializable data classes for a product-update tool. ManagedProductInfo copies a product
 * record from an IManagedProduct3, or blanks every field when none is given, and derives an
 * MnSState from its expiry fields. SoftwareUpdate copies an ISoftwareUpdate and passes its
 * Description text through StagingDescription, which tries to read it as XML and otherwise keeps
 * the raw text as the description. SAU_Proxy, SAU_Schedule, SAU_SMTP and SAU_Timeout hold settings
 * with defaults, and some of their values are clamped. StatusHelper turns an MnSState number into
 * a localized status string.
 */
using NLog;
using PelvaNia.AT_AU.Util.Resources;
using Sage.Ssdp.Security.Client;
using System;
using System.IO;
using System.Text;
using System.Xml.Serialization;

namespace PelvaNia.AT_AU.Util
{
    /// <summary>
    /// Product record that can be filled from an IManagedProduct3, serialized with XmlSerializer,
    /// compared with Equals and dumped as text with ToString.
    /// </summary>
    [Serializable]
    public class ManagedProductInfo
    {
        public ManagedProductInfo()
        {
            // The parameterless constructor is also the one XmlSerializer calls, so deserialized
            // objects start from the Initialize defaults before any XML values are applied.
            Initialize();
        }
        public ManagedProductInfo(IManagedProduct3 product)
        {
            // A null product gives the same blank state as the parameterless constructor instead
            // of throwing.
            if (product == null)
            {
                Initialize();
                return;
            }
            ProductId = product.ProductId;
            ProductLineName = product.ProductLineName;
            VersionId = product.VersionId;
            SerialNumber = product.SerialNumber;
            ClientId = product.ClientId;
            Locale = product.Locale;
            DisplayName = product.DisplayName;

            // This constructor does not call Initialize, so every field that has no counterpart on
            // the interface must be reset here by hand.
            Description = UpdateTypeId = string.Empty;
            linkBusCare = linkChat = linkProdDetail = linkInvAPI = linkInvoice = string.Empty;
            IsUpdateAvailable = false;

            IsNotifyOnly = product.IsNotifyOnly;
            IsInstalled = product.IsInstalled;
            IsSubscription = product.IsSubscription;        
            InvoiceSearchParms = product.InvoiceSearchParms;
            CurrentSubscriptionExpriy = product.CurrentSubscriptionExpriy;
            Executables = product.Executables;
            Attributes = product.Attributes;
            ExpiryGap = product.ExpiryGap;
            // OA date -1 makes ExpiryDate.ToOADate() return -1, so ExpiryStatus reports Expired
            // until a real expiry date is set, unless MnS does not apply or an override is set.
            ExpiryDate = DateTime.FromOADate(-1);
            IsMnSApplicable = IsOverride = false;

            // Together with the property setters, this guarantees that Executables and Attributes
            // are never null after construction, which Equals and ToString rely on when they read
            // Length.
            if (Executables == null)
            {
                Executables = new string[0];
            }
            if (Attributes == null)
            {
                Attributes = new Attribute[0];
            }
            // These three defaults match Initialize, so both constructor paths agree on download
            // action, override code and e-mail sending.
            DownloadAction = SAU_Download.dnActions.GlobalOverride;
            OverrideCode = string.Empty;
            SendEmail = true;
        }

        /// <summary>
        /// Puts every field into a blank state. Strings become empty, flags become false, and the
        /// arrays become empty rather than null.
        /// </summary>
        private void Initialize()
        {
            ProductId = ProductLineName = VersionId = SerialNumber = ClientId = Locale = DisplayName 
                = Description = UpdateTypeId = string.Empty;
            IsUpdateAvailable = IsInstalled = IsNotifyOnly = IsSubscription = false;
            linkBusCare = linkProdDetail = linkChat = linkInvoice = linkInvAPI = InvoiceSearchParms = string.Empty;
            CurrentSubscriptionExpriy = DateTime.Today;
            // ExpiryGap is compared against whole and partial days in ExpiryStatus, so 90 means a
            // product becomes NearingExpiry 90 days before ExpiryDate.
            ExpiryGap = 90;
            ExpiryDate = DateTime.FromOADate(-1);
            IsOverride = IsMnSApplicable = false;
            Executables = new string[0];
            Attributes = new Attribute[0];
            DownloadAction = SAU_Download.dnActions.GlobalOverride;
            OverrideCode = string.Empty;
            SendEmail = true; 
        }

        #region IManagedProduct3 Implementation

        public string ProductId { get; set; }
        public string ProductLineName { get; set; }
        public string VersionId { get; set; }
        public string SerialNumber { get; set; }
        public string ClientId { get; set; }
        public string Locale { get; set; }
        public string DisplayName { get; set; }
        public long ExpiryGap { get; set; }
        public bool IsNotifyOnly { get; set; }
        /// <summary>
        /// Excluded from XML, so after deserialization SendEmail always holds the constructor
        /// default of true.
        /// </summary>
        [XmlIgnore]
        public bool SendEmail { get; set; }
        public bool IsInstalled { get; set; }
        public bool IsSubscription { get; set; }
        public string InvoiceSearchParms { get; set; }
        public DateTime CurrentSubscriptionExpriy { get; set; }
        /// <summary>
        /// Both the getter and the setter replace null with an empty array, so callers can read
        /// Length or loop without a null check.
        /// </summary>
        public string[] Executables 
        {
            get
            {
                if(executables == null)
                {
                    executables = new string[0];
                }
                return executables; 
            }
            set { executables = value == null ? new string[0] : value; }
        }
        /// <summary>
        /// Same null-to-empty rule as Executables, applied to the Attribute array.
        /// </summary>
        public Attribute[] Attributes
        {
            get
            {
                if (attributes == null)
                {
                    attributes = new Attribute[0];
                }
                return attributes;
            }
            set { attributes = value == null ? new Attribute[0] : value; }
        }
        private string[] executables;
        private Attribute[] attributes;
        #endregion

        #region SoftwareUpdate

        public string UpdateTypeId { get; set; }
        public DateTime ExpiryDate { get; set; }

        /// <summary>
        /// ExpiryStatus produces only NotApplicable, Active, NearingExpiry, Expired and Overridden.
        /// StatusHelper.getStatus relies on the integer values of these members.
        /// </summary>
        public enum MnSState { NotApplicable, Active, NearingExpiry, Expired, Overridden, Missing, Abort }

        #endregion

        #region ManagedProductInfo
        
        public bool IsMnSApplicable { get; set; }
             
        public bool IsOverride { get; set; }
        
        public string Description { get; set; }
        public string linkBusCare { get; set; }
        public string linkProdDetail { get; set; }
        public string linkChat { get; set; }
        public string linkInvoice { get; set; }
        public string linkInvAPI { get; set; }
        [XmlIgnore]
        public DateTime LastNotifyInvoiceDate { get; set; }
        /// <summary>
        /// The order of checks sets precedence: a non-applicable product is never reported as
        /// expired, and an override hides any expiry. For example, with ExpiryGap 90, an ExpiryDate
        /// 30 days ahead gives NearingExpiry, 120 days ahead gives Active, and yesterday gives
        /// Expired.
        /// </summary>
        [XmlIgnore]
        public MnSState ExpiryStatus 
        {
            get
            {
                if (!IsMnSApplicable)
                {
                    return MnSState.NotApplicable;
                }
                else if (IsOverride)
                {
                    return MnSState.Overridden;
                }
                else if (ExpiryDate.ToOADate() <= 0)
                {
                    return MnSState.Expired;
                }
                else
                {
                    // DateTime.Now includes the time of day, so an ExpiryDate of today at midnight
                    // already yields a negative span and reads as Expired.
                    TimeSpan ts = ExpiryDate - DateTime.Now;
                    if (ts.TotalDays <= 0)
                    {
                        return MnSState.Expired;
                    }
                    else if (ts.TotalDays <= ExpiryGap)
                    {
                        return MnSState.NearingExpiry;
                    }
                    return MnSState.Active;
                }
            }
        }
        public string LaunchParms { get; set; }
        public string FutureVersionId { get; set; }
        public string FileName { get; set; }
        public long FileLength { get; set; }
        public bool IsUpdateAvailable { get; set; }
        [XmlIgnore]
        public DateTime LastNotifyUpdateAvailDate { get; set; }

        public SAU_Download.dnActions DownloadAction { get; set; }
        public string OverrideCode { get; set; }
        [XmlIgnore]
        public SAUData SID => new SAUData() { ProductID = ProductId, SerialNumber = SerialNumber };
        [XmlIgnore]
        public string encodedSID { get; set; }
        #endregion

        #region Overrides
        /// <summary>
        /// Must enforce the install aspects, since IsInstalled describes the two kinds of Managed Products.
        /// </summary>
        /// <param name="other">an object to compare us to</param>
        /// <returns>true if they are the same object type, with simple identical fields, and virtually identical array elements</returns>
        public override bool Equals(object other)
        {
            // Returns false at once when IsInstalled differs. It then compares IsNotifyOnly,
            // ProductId, VersionId, SerialNumber, ClientId, Locale, DisplayName and the executable
            // count. ProductLineName, Attributes, expiry and link fields are ignored.
            bool rval = false;
            if (other is ManagedProductInfo)
            {
                ManagedProductInfo otherMan = other as ManagedProductInfo;
                rval = IsInstalled != otherMan.IsInstalled;
                if (rval)
                {
                    return false;
                }
                rval = IsNotifyOnly == otherMan.IsNotifyOnly
                    && string.Equals(ProductId, otherMan.ProductId)
                    && string.Equals(VersionId, otherMan.VersionId)
                    && string.Equals(SerialNumber, otherMan.SerialNumber)
                    && string.Equals(ClientId, otherMan.ClientId)
                    && string.Equals(Locale, otherMan.Locale)
                    && string.Equals(DisplayName, otherMan.DisplayName)
                    && Executables.Length == otherMan.Executables.Length;
                // Executables are matched without regard to order, so {a,b} equals {b,a}. Each
                // entry of this list is searched for in the other list, and the first entry with
                // no match ends the loop with false.
                if (rval)
                {
                    for (int executableCount = 0; executableCount < Executables.Length; ++executableCount)
                    {
                        bool foundExe = false;
                        for (int searchCount = 0; searchCount < otherMan.Executables.Length; ++searchCount)
                        {
                            if (string.Equals(Executables[executableCount], otherMan.Executables[searchCount]))
                            {
                                foundExe = true;
                                break;
                            }
                        }
                        if (!foundExe)
                        {
                            rval = false;
                            break;
                        }
                    }
                }
            }
            return rval;
        }

        public override int GetHashCode()
        {
            return base.GetHashCode();
        }

        /// <summary>
        /// Builds a multi-line text dump. Expiry lines appear only when IsMnSApplicable is true,
        /// and the update lines appear only when IsUpdateAvailable is true.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("\r\n\r\nManagedProductInfo");
            MyOutput.Appendline(sb, "Product Id", ProductId);
            MyOutput.Appendline(sb, "Product Line Name", ProductLineName);
            MyOutput.Appendline(sb, "Display Name", DisplayName);
            MyOutput.Appendline(sb, "Installed VersionId", VersionId);
            MyOutput.Appendline(sb, "Serial Number", SerialNumber);
            MyOutput.Appendline(sb, "Client Id", ClientId);
            sb.AppendLine("\tIsNotifyOnly:\t" + (IsNotifyOnly ? "true" : "false"));
            sb.AppendLine("\tIsInstalled:\t" + (IsInstalled ? "true" : "false"));

            // The label is written with Append rather than AppendLine, so the first executable
            // follows on the same line as the label.
            if (Executables != null && Executables.Length > 0)
            {
                sb.Append("\tExecutables:\t");
                for (int iExe = 0; iExe < Executables.Length; iExe++)
                {
                    sb.AppendLine("\t\t" + Executables[iExe]);
                }
            }

            sb.AppendLine("\tIsMnSApplicable:\t" + (IsMnSApplicable ? "true" : "false"));

            if (IsMnSApplicable)
            {
                MyOutput.Appendline(sb, "\tExpiry Date", ExpiryDate.ToShortDateString());
                MyOutput.Appendline(sb, "\tExpiry Gap", ExpiryGap.ToString());
            }

            sb.AppendLine("\tIsOverride:\t" + (IsOverride ? "true" : "false"));

            MyOutput.Appendline(sb, "linkBusCare (linkone)", linkBusCare);
            MyOutput.Appendline(sb, "linkProdDetail (linktwo)", linkProdDetail);
            MyOutput.Appendline(sb, "linkChat (linkChat)", linkChat);
            if (IsUpdateAvailable)
            {
                sb.AppendLine("\tIsUpdateAvailable:\t" + (IsUpdateAvailable ? "true" : "false"));
                    MyOutput.Appendline(sb, "UpdateTypeId", UpdateTypeId);
                    MyOutput.Appendline(sb, "LaunchParms", LaunchParms);
                    MyOutput.Appendline(sb, "FutureVersionId", FutureVersionId);
                    MyOutput.Appendline(sb, "FileName", FileName);
                    MyOutput.Appendline(sb, "FileLength", FileLength.ToString());
            }
            return sb.ToString();
        }

        private static readonly DateTime begin1900 = new DateTime(1900, 1, 2, 0, 0, 0);
        #endregion
    }

    /// <summary>
    /// Event payload that carries one ManagedProductInfo to handlers.
    /// </summary>
    public class ManagedProductEventArgs : EventArgs
    {
        public ManagedProductInfo ManagedProduct { get; set; }
        public ManagedProductEventArgs()
        { }
    }

    /// <summary>
    /// Proxy settings. The address and domain start empty rather than null, and credentials is a
    /// public field created with the object.
    /// </summary>
    [Serializable]
    public class SAU_Proxy
    {
        public bool use { get; set; }
        public bool usedefault { get; set; }
        public bool usedefaultcredentials { get; set; }
        private String m_address = String.Empty;
        public String address
        {
            get { return m_address; }
            set { m_address = value; }
        }
        private String m_domain = String.Empty;
        public String domain
        {
            get { return m_domain; }
            set { m_domain = value; }
        }
        public Credentials credentials = new Credentials();
    }

    /// <summary>
    /// Schedule settings with defaults recurrencetype 1, periodicity 1 and weekdays 2. These are
    /// XML-serialized through their public properties.
    /// </summary>
    [Serializable]
    public class SAU_Schedule
    {
        private int m_recurrencetype = 1;
        public int recurrencetype
        {
            get { return m_recurrencetype; }
            set { m_recurrencetype = value; }
        }

        private int m_periodicity = 1;
        public int periodicity
        {
            get { return m_periodicity; }
            set { m_periodicity = value; }
        }

        private int m_weekdays = 2;
        public int weekdays
        {
            get { return m_weekdays; }
            set { m_weekdays = value; }
        }

        public int daynumber { get; set; }
        public int weekofmonth { get; set; }
        public int montlyrecurrencetype { get; set; }

        /// <summary>
        /// Clamped to the range 0 to 1440, the number of minutes in a day, on both set and get. For
        /// example, setting 1500 stores 1440, and setting -5 stores 0.
        /// </summary>
        private int m_timetoexecuteschedcheck = 0;
        public int timetoexecuteschedcheck
        {
            get
            {
                if (m_timetoexecuteschedcheck > (24*60))
                    return (24*60);
                if (m_timetoexecuteschedcheck < 0)
                    return 0;
                return m_timetoexecuteschedcheck;
            }
            set
            {
                m_timetoexecuteschedcheck = value > (24*60) ? (24*60) : value < 0 ? 0 : value;
            }
        }

        /// <summary>
        /// -1 means not yet set. The first read replaces it with today's OA day number and stores
        /// that value, so later reads return the same day even after midnight.
        /// </summary>
        private int m_startday0 = -1;
        public int startday0
        {
            get
            {
                m_startday0 = m_startday0 < 0 ? (int)DateTime.Today.ToOADate() : m_startday0;
                return m_startday0;
            }
            set
            {
                m_startday0 = value < 0 ? (int)DateTime.Today.ToOADate() : value;
            }
        }

        /// <summary>
        /// Returns an OA day number for the start of the current period. Case 1 gives the most
        /// recent Sunday: on a Wednesday, DayOfWeek is 3, so three days are subtracted. Case 2
        /// gives the first of the month: on the 15th, 14 days are subtracted. Case 0 and any
        /// unknown value give today.
        /// </summary>
        public static int CalcStartDay0(int recurrencetype)
        {
            switch (recurrencetype)
            {
                default:
                case 0:
                    // DateTime.Today has no time part, so the int cast of ToOADate is an exact day
                    // number.
                    return (int)DateTime.Today.ToOADate();
                case 1:
                    return (int)DateTime.Today.ToOADate() - (int)DateTime.Today.DayOfWeek;
                case 2:
                    return (int)DateTime.Today.ToOADate() - (DateTime.Today.Day - 1);
            }
        }

        public SAU_Schedule() { }
    }

    /// <summary>
    /// SMTP settings. The port is kept as a string.
    /// </summary>
    [Serializable]
    public class SAU_SMTP
    {
        private String m_server = String.Empty;
        public String server 
        {
            get { return m_server; }
            set { m_server = value; }
        }

        private String m_port = "25";
        public String port
        {
            get
            {
                // A null or empty stored port reads back as "25", while the stored value itself is
                // left unchanged.
                if (!string.IsNullOrEmpty(m_port))
                    return m_port;
                return "25";
            }
            set
            {
                m_port = value;
            }
        }

        public bool useSSL { get; set; }
        public bool useCustomCredentials { get; set; }
        private String m_from = String.Empty;
        public String from
        {
            get { return m_from; }
            set { m_from = value; }
        }
        
        public Credentials credentials = new Credentials();
    }
    /// <summary>
    /// Update package record. It is built from an ISoftwareUpdate, or left blank with empty strings
    /// and zeros when none is given.
    /// </summary>
    [Serializable]
    public class SoftwareUpdate
    {
        public SoftwareUpdate()
        {
            Initialize();
        }

        public SoftwareUpdate(ISoftwareUpdate isu)
        {
            if (isu == null)
            {
                Initialize();
                return;
            }
            BundleName = isu.BundleName;
            UpdateId = isu.UpdateId;
            ProductId = isu.ProductId;
            VersionId = isu.VersionId;
            UpdateTypeId = isu.UpdateTypeId;
            FileName = isu.FileName;
            FriendlyName = isu.FriendlyName;
            FileLength = isu.FileLength;

            // The update's Description may carry XML. If it does not parse, sd.description holds
            // the raw text and every other sd field stays empty or 0, so plain descriptions still
            // come through.
            StagingDescription sd = new StagingDescription(isu.Description);

            Description = sd.description;
            ReleaseDate = sd.releasedate;
            linkBusCare_Override = sd.linkone;
            linkProdDetail_Override = sd.linktwo;
            linkChat_Override = sd.linkChat;
            linkInvoice_Override = sd.linkInvoice;
            LaunchParms = sd.launchparms;            
            NotifyOnly_Override = sd.notifyonly;            
            DownloadAction_Override = sd.donwnloadaction;
            // Any nonzero value from the XML counts as true.
            canruninservice = sd.canruninservice == 0 ? false : true;
        }

        private void Initialize()
        {
            BundleName = UpdateId = ProductId = VersionId = UpdateTypeId = FileName
                = FriendlyName = linkProdDetail_Override = linkBusCare_Override 
                = linkChat_Override = linkInvoice_Override = LaunchParms = Description = ReleaseDate = string.Empty;
            // Zero is also what the override fields receive when the description text is not XML.
            NotifyOnly_Override = 0;
            DownloadAction_Override = 0;
            FileLength = 0;
            canruninservice = false;
        }

        public string BundleName { get; set; }
        public string UpdateId { get; set; }
        public string ProductId { get; set; }
        public string VersionId { get; set; }
        public string UpdateTypeId { get; set; }
        public string FileName { get; set; }
        public long FileLength { get; set; }
        public string FriendlyName { get; set; }
        public string Description { get; set; }
        public string linkProdDetail_Override { get; set; }
        public string linkBusCare_Override { get; set; }
        public string linkChat_Override { get; set; }
        public string linkInvoice_Override { get; set; }
        public string LaunchParms { get; set; }
        public int NotifyOnly_Override { get; set; }
        public int DownloadAction_Override { get; set; }
        public bool canruninservice { get; set; }
        public string ReleaseDate { get; set; }
        
        /// <summary>
        /// FileName and FileLength are listed only when FileName is non-empty. All other fields are
        /// always written.
        /// </summary>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            sb.AppendLine("\r\n\r\nSoftwareUpdate Package");
            MyOutput.Appendline(sb, "BundleName", BundleName);
            MyOutput.Appendline(sb, "UpdateId", UpdateId);
            MyOutput.Appendline(sb, "ProductId", ProductId);
            MyOutput.Appendline(sb, "VersionId", VersionId);
            MyOutput.Appendline(sb, "UpdateTypeId", UpdateTypeId);
            if (!string.IsNullOrEmpty(FileName))
            {
                MyOutput.Appendline(sb, "FileName", FileName);
                MyOutput.Appendline(sb, "FileLength", FileLength.ToString());
            }
            MyOutput.Appendline(sb, "FriendlyName", FriendlyName);
            MyOutput.Appendline(sb, "Description", Description);
            MyOutput.Appendline(sb, "linkBusCare_Override (ms.linkone)", linkBusCare_Override);
            MyOutput.Appendline(sb, "linkProdDetail_Override (ms.linktwo)", linkProdDetail_Override);
            MyOutput.Appendline(sb, "linkChat_Override (ms.linkchat)", linkChat_Override);
            MyOutput.Appendline(sb, "linkInvoice_Override (ms.linkinvoice)", linkInvoice_Override);
            MyOutput.Appendline(sb, "LaunchParms", LaunchParms);
            MyOutput.Appendline(sb, "ReleaseDate", ReleaseDate);
            MyOutput.Appendline(sb, "NotifyOnly_Override", NotifyOnly_Override.ToString());
            MyOutput.Appendline(sb, "DownloadAction_Override", DownloadAction_Override.ToString());
            return sb.ToString();
        }
    }
    /// <summary>
    /// XML payload that travels inside an update's Description text and holds links, launch
    /// parameters, release date and integer action flags.
    /// </summary>
    [Serializable]
    public class StagingDescription
    {
        private static readonly Logger logger = LogManager.GetCurrentClassLogger();

        public string linkone { get; set; }
        public string linktwo { get; set; }
        public string linkChat { get; set; }
        public string linkInvoice { get; set; }
        public string launchparms { get; set; }
        public string description { get; set; }
        public string releasedate { get; set; }
        public int donwnloadaction { get; set; }
        public int notifyonly { get; set; }
        public int canruninservice { get; set; }
        public int preinstallaction { get; set; }
        public int postinstallaction { get; set; }

        public StagingDescription() { }

        /// <summary>
        /// Parses the given text through ReadMe. The success flag is discarded, so callers see
        /// failure only as empty fields plus the raw text in description.
        /// </summary>
        public StagingDescription(string datastream)
        {
            ReadMe(datastream);
        }

        /// <summary>
        /// Fills each string field with its own name and zeros the integers. When bBuildXML is
        /// true, the object is also written to StagingDescription.xml, so the file shows the
        /// element layout.
        /// </summary>
        public StagingDescription(bool bBuildXML)
        {
            linkone = "linkone";
            linktwo = "linktwo";
            linkChat = "linkChat";
            linkInvoice = "linkInvoice";
            launchparms = "launchparms";
            description = "description";
            releasedate = "releasedate";
            notifyonly = donwnloadaction = canruninservice = preinstallaction = postinstallaction = 0;
            
            if (bBuildXML)
                StoreMe();
        }

        /// <summary>
        /// Resets all twelve properties to empty or 0. ReadMe calls this first, so a failed parse
        /// never leaves values from an earlier read.
        /// </summary>
        public void Initialize()
        {
            linkone = linktwo = linkChat = linkInvoice = launchparms = description = releasedate = string.Empty;
            notifyonly = donwnloadaction = canruninservice = preinstallaction = postinstallaction = 0;
        }

        /// <summary>
        /// Copies all twelve properties from a freshly deserialized instance, because XmlSerializer
        /// can only create a new object and cannot fill this one.
        /// </summary>
        private void CopyMe(StagingDescription obj)
        {
            linkone = obj.linkone;
            linktwo = obj.linktwo;
            linkChat = obj.linkChat;
            linkInvoice = obj.linkInvoice;
            launchparms = obj.launchparms;
            description = obj.description;
            releasedate = obj.releasedate;
            notifyonly = obj.notifyonly;
            canruninservice = obj.canruninservice;
            donwnloadaction = obj.donwnloadaction;
            preinstallaction = obj.preinstallaction;
            postinstallaction = obj.postinstallaction;
        }

        /// <summary>
        /// Overwrites StagingDescription.xml in the app storage path, since the StreamWriter is
        /// opened with append set to false. It returns true only when serialization finishes.
        /// Exceptions are logged and give false, and the writer is closed in finally on both paths.
        /// </summary>
        public bool StoreMe()
        {
            MyOutput.LogBegin(ReflectionUtil.get_current_method_name(), string.Empty);
            StreamWriter oStreamWriter = null;
            bool bret = false;
            try
            {
                string filename = SAU_Environment.GetAppStoragePath("StagingDescription.xml");
                // Init an instance of XmlSerializer
                XmlSerializer oXmlSerializer = new XmlSerializer(typeof(StagingDescription));
                //Init an instance of StreamWriter to write data to file 
                oStreamWriter = new StreamWriter(filename, false);
                // Serialize this description in XML format
                oXmlSerializer.Serialize(oStreamWriter, this);
                bret = true;
            }
            catch (Exception exp)
            {
                MyOutput.LogException(exp, ReflectionUtil.get_current_method_name(), string.Empty);
            }
            finally
            {
                if (oStreamWriter != null)
                    oStreamWriter.Close();
            }
            MyOutput.LogEnd(ReflectionUtil.get_current_method_name(), string.Format("saved = {0}", bret));
            return bret;
        }

        /// <summary>
        /// Parses datastream as StagingDescription XML. On any exception, including a null
        /// datastream, where the StringReader constructor throws, the fields stay at their
        /// Initialize defaults and description becomes the input text. No error is logged.
        /// </summary>
        public bool ReadMe(string datastream)
        {
            XmlSerializer oXmlSerializer;
            StringReader oStringReader = null;
            bool bret = false;
            this.Initialize();
            try
            {
                oXmlSerializer = new XmlSerializer(typeof(StagingDescription));
                oStringReader = new StringReader(datastream);
                StagingDescription sd = (StagingDescription)oXmlSerializer.Deserialize(oStringReader);
                CopyMe(sd);
                bret = true;
            }
            catch
            {
                this.description = datastream;
            }
            return bret;
        }
    }
    /// <summary>
    /// Timeouts in milliseconds, the same unit CalcTimeoutAmount returns. 300000 ms is five
    /// minutes, which is both the default and the floor for each value.
    /// </summary>
    [Serializable]
    public class SAU_Timeout
    {
        public const int MINDOWNLOAD = 300000;
        public const int MINCHECK = 300000;
        public const int MINCONNECT = 300000;


        private int check = 300000;
        public int Check
        {
            get { return check; }
            // Values below the minimum are raised to it. For example, setting 1000 stores 300000,
            // and larger values are kept as they are.
            set { check = (value < MINCHECK) ? MINCHECK : value; }
        }
        private int connect = 300000;
        public int Connect
        {
            get { return connect; }
            set { connect = (value < MINCONNECT) ? MINCONNECT : value; }
        }
        private int download = 300000;
        public int Download
        {
            get { return download; }
            set { download = ((value < MINDOWNLOAD) ? MINDOWNLOAD : value); }
        }

        /// <summary>
        /// Converts minute and second strings to milliseconds. For example, "2" and "30" give (120
        /// + 30) * 1000 = 150000. Null or empty strings count as 0, and non-numeric text throws
        /// from Convert.ToInt32. The result is not clamped, so it must go through a setter to have
        /// the minimum applied.
        /// </summary>
        public static int CalcTimeoutAmount(string Min, string Sec)
        {
            int minutes = 0;
            int seconds = 0;

            if (string.IsNullOrEmpty(Min))
                minutes = 0;
            else
                minutes = Convert.ToInt32(Min);
            
            if (string.IsNullOrEmpty(Sec))
                seconds = 0;
            else
                seconds = Convert.ToInt32(Sec);

            return ((minutes * 60) + seconds) * 1000;
        }
    }
}

namespace PelvaNia.AT_AU.Util.UpdateInfo
{
    /// <summary>
    /// Maps expiry states to display text through the Localization resources.
    /// </summary>
    public class StatusHelper
    {
        #region Localization
        /// <summary>
        /// Takes the state as an int, so callers cast ExpiryStatus. Missing, Abort and any number
        /// outside the enum fall to the default branch and get the not-applicable text.
        /// </summary>
        public static string getStatus(int intExpiryStatus)
        {
            string retStatus = string.Empty;

            switch(intExpiryStatus)
            {
                case (int)ManagedProductInfo.MnSState.Active:
                    retStatus = Localization.GetString("rowStatusCurrent");
                    break;

                case (int)ManagedProductInfo.MnSState.NearingExpiry:
                    retStatus = Localization.GetString("rowStatusNearingExpiration");
                    break;

                case (int)ManagedProductInfo.MnSState.Expired:
                    retStatus = Localization.GetString("rowStatusExpired");
                    break;

                case (int)ManagedProductInfo.MnSState.Overridden:
                    retStatus = Localization.GetString("rowStatusTempOverride");
                    break;

                case (int)ManagedProductInfo.MnSState.NotApplicable:
                default:
                    retStatus = Localization.GetString("rowStatusNotApplicable");
                    break;
            }

            return retStatus;
        }
    #endregion
    }
}
