/*
 * Keeps the machine-wide mail server settings in EmailSettings.xml, inside a BiCore folder under
 * the common application data folder. The constructor that takes a path loads that file when it
 * exists, or writes a file of defaults when it does not. The parameterless constructor leaves the
 * settings unset and is the one XmlSerializer uses. The SMTP password is stored only in scrambled
 * form in SMTPPWD, and SMTPPassword scrambles or unscrambles it with a scheme chosen by
 * DefinitionVersion.
 */
using System;
using System.IO;
using System.Xml.Serialization;

namespace Evdavia.NET.Publishing
{
	
	
	[Serializable()]
	[XmlRoot("EmailSettings")]
	public class EmailSettings
	{

		private const string ek = "<email-settings-scramble-key>";
		public static string GetFolderPath()
		{
		    return  Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\BiCore";
        }

        public static string GetFilePath()
		{
            return  Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) + @"\BiCore\EmailSettings.xml";
        }


		private FileOutput _FileDetails = new FileOutput();


		#region Constructors
		/// <summary>
		/// DefinitionVersion is set to 2 before the copy. Copying SMTPPassword therefore
		/// unscrambles with the file's own scheme (1 when the file has no DefinitionVersion
		/// element) and rescrambles with scheme 2, so the next Save writes the password in
		/// byte-string form.
		/// </summary>
		public EmailSettings(string ConfigPath)
		{
			DefinitionVersion = "2";

			_filePath = EmailSettings.GetFilePath();
			if (File.Exists(_filePath))
			{
				ConfigurationExists = true;
				EmailSettings es = (EmailSettings)ObjectSerializer.Deserialize(File.ReadAllText(_filePath), typeof(EmailSettings));
				ConfigurationExists = true;
				ExchangeServer = es.ExchangeServer;
				ExchUserName = es.ExchUserName;
				SMTPEmailAddr = es.SMTPEmailAddr;
				SMTPLogonUserName = es.SMTPLogonUserName;
				SMTPOutgoingMailServer = es.SMTPOutgoingMailServer;
				SMTPPassword = es.SMTPPassword;
				SMTPYourName = es.SMTPYourName;
				useSSL = es.useSSL;
				PortNumber = es.PortNumber;
                _MailServerOption = es._MailServerOption;
			}
			else
			{
				// With no file, the defaults are empty server fields, port 25, no SSL and Outlook.
				// Save writes them so that later loads find a file.
				ConfigurationExists = true;
				useSSL = false;
				ExchangeServer = "";
				ExchUserName = "";
				SMTPEmailAddr = "";
				SMTPLogonUserName = "";
				SMTPOutgoingMailServer = "";
				SMTPPassword = "";
				SMTPYourName = "";
				PortNumber = 25;
				_MailServerOption = MailServerOption.OUTLOOK;

                this.Save();
			}
		}
		/// <summary>
		/// Every instance that XmlSerializer builds starts at version 2, until
		/// ObjectSerializer.Deserialize lowers it to 1 for XML that has no DefinitionVersion
		/// element.
		/// </summary>
		public EmailSettings()
		{
			DefinitionVersion = "2";
			_filePath = EmailSettings.GetFilePath();
		}
		#endregion
		/// <summary>
		/// Creates the BiCore folder when it is missing, then overwrites the file at _filePath with
		/// the serialized settings.
		/// </summary>
		public void Save()
		{
			string dir = EmailSettings.GetFolderPath();
			if (!Directory.Exists(dir))
			{
				try
				{
					Directory.CreateDirectory(dir);
				}
				catch (Exception ex)
				{
					throw ex;
				}
				}
            File.WriteAllText(_filePath, ObjectSerializer.Serialize(this, typeof(EmailSettings)));
		
		}
		public void Remove()
		{}

		
		public string ExchangeServer { set; get; }
		public string ExchUserName { set; get; }
		public string SMTPYourName { set; get; }
		public string SMTPEmailAddr { set; get; }
		public string SMTPOutgoingMailServer { set; get; }
		public string SMTPLogonUserName { set; get; }
		/// <summary>
		/// The scrambled password as written to XML; SMTPPassword is ignored by the serializer, so
		/// this is the only password field stored.
		/// </summary>
		public string SMTPPWD { set; get; }
		
		[XmlIgnore()]
		public string SMTPPassword
		{
			set
			{
				if (string.IsNullOrEmpty(value))
				{
					SMTPPWD = "";
				}
				else
				{
					// An empty or 1 version selects the ASCII scrambler and any other value
					// selects the byte-string scrambler. The getter below must make the same
					// choice, or the stored text will not unscramble.
					if (string.IsNullOrEmpty(DefinitionVersion) || DefinitionVersion == "1")
					{
						CAsciiScrambler sc = new CAsciiScrambler();
						SMTPPWD = sc.Scramble(value, ek);
					}
					else
					{
                        CByteStringScrambler sc = new CByteStringScrambler();
						SMTPPWD = sc.Scramble(value, ek);
					}
				}
			}
			get
			{
				if (string.IsNullOrEmpty(SMTPPWD))
				{
					return "";
				}
				else
				{
					if (string.IsNullOrEmpty(DefinitionVersion) || DefinitionVersion == "1")
					{
						CAsciiScrambler sc = new CAsciiScrambler();
						return sc.Unscramble(SMTPPWD, ek);
					}
					else
					{
						CByteStringScrambler sc = new CByteStringScrambler();
						return sc.Unscramble(SMTPPWD, ek);
					}
				}
			}
		}
		public int PortNumber { set; get; }
		public bool useSSL { set; get; }
		
		/// <summary>
		/// The later names share the values of the first five, so comparing against either name
		/// gives the same result.
		/// </summary>
		public  enum MailServerOption
		{
			NONE,
			SMTP,
			EXCHANGE,
			OUTLOOK,
			OFFICE365,
			// The names the publishing engine and the distribution settings window use.
			None = NONE,
			Exchange = EXCHANGE,
			Outlook = OUTLOOK,
			MAPIorOutlook = OUTLOOK,
			Office365 = OFFICE365,
			Outlook365 = OFFICE365,
			isExchangeOffice365 = OFFICE365
		}
		

		public MailServerOption _MailServerOption { set; get; }

		public string DefinitionVersion {set; get;}


		[XmlIgnore()]
		public bool ConfigurationExists { set; get; }
		
		private string _filePath;
		[XmlIgnore()]
		public string FilePath
		{
			set{_filePath = value;}
			get{return _filePath;}
		}
		[XmlIgnore()]
		public string XML
		{
			get
			{
				return ObjectSerializer.Serialize(this,typeof(EmailSettings));
			}
		}
		
		[XmlIgnore()]public FileOutput FileDetails { set{_FileDetails = value;} get{return _FileDetails;}}

	}
}
