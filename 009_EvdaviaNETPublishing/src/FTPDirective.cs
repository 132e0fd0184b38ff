/*
 * Describes an FTP publishing target (server, folder, port, user name, enabled flag, output file
 * details) and serializes itself as the third section of a directive file. Only the scrambled
 * password is stored, in PWD. Password converts it with the ASCII scrambler when DefinitionVersion
 * is empty or 1, and with the byte-string scrambler otherwise.
 */
using System;
using Evdavia.NET.Publishing.Interfaces;
using System.Xml.Serialization;
	namespace Evdavia.NET.Publishing
{
	
	
	[Serializable()]
	[XmlRoot("FTPDirective")]
    public class FTPDirective : IFTPPublishPoint
    {
		private bool _isEnabled;
		private FileOutput _FileDetails = new FileOutput();
		private const string ek = "<ftp-directive-scramble-key>";
		
		/// <summary>
		/// New and deserialized instances start at version 2; ObjectSerializer.Deserialize sets 1
		/// when the XML has no DefinitionVersion element.
		/// </summary>
		public FTPDirective()
		{
			DefinitionVersion = "2";
		}
		public bool isEnabled { get { return _isEnabled; } set { _isEnabled = value; } }
		public FileOutput FileDetails { set { _FileDetails = value; } get { return _FileDetails; } }
		public string XML
		{
			get
			{
				return ObjectSerializer.Serialize(this,typeof(FTPDirective));
			}
		}
		public string Username { set; get; }
		public string PWD { set; get; }

		[XmlIgnore()]
		public string Password
		{
			set
			{
				// A null or empty password is stored as an empty string, and the getter returns an
				// empty string for it, so no scrambler ever sees empty input.
				if (string.IsNullOrEmpty(value))
				{
					PWD = "";
				}
				else
				{
					if (string.IsNullOrEmpty(DefinitionVersion) || DefinitionVersion == "1")
					{
						CAsciiScrambler sc = new CAsciiScrambler();
						PWD = sc.Scramble(value, ek);
					}
					else
					{
						CByteStringScrambler sc = new CByteStringScrambler();
						PWD = sc.Scramble(value, ek);
					}
				}

			}
			get
			{
				if (string.IsNullOrEmpty(PWD))
				{
					return "";
				}
				else
				{
					if (string.IsNullOrEmpty(DefinitionVersion) || DefinitionVersion == "1")
					{
						CAsciiScrambler sc = new CAsciiScrambler();
						return sc.Unscramble(PWD, ek);
					}
					else
					{
						CByteStringScrambler sc = new CByteStringScrambler();
						return sc.Unscramble(PWD, ek);
					}
				}

			}
		}
		public string Server { set; get; }
		public string Folder { set; get; }
		public int PortNumber { set; get; }

		public string DefinitionVersion { set; get; }
	}
}
