/*
 * Loads and saves one publishing directive file, made of the e-mail, directory and FTP XML
 * sections joined by ObjectSerializer's delimiter, in that fixed order. Loading splits the text
 * and picks each section's type by its position. It then copies the values into the e-mail,
 * directory and FTP objects this instance already holds, rather than replacing those objects. SMS,
 * web and SharePoint targets are neither saved nor loaded.
 */
using System;
using System.IO;
using System.Collections;
using  Evdavia.NET.Publishing.Interfaces;

namespace Evdavia.NET.Publishing
{
	public partial class PublishingDirective : IPublishDirective
	{
		#region Constructors
		public PublishingDirective()
		{}
		/// <summary>
		/// Loads before setting File. A missing file leaves the default targets in place but still
		/// records the name, so a later Save creates the file.
		/// </summary>
		public PublishingDirective(string FileName)
		{
			Load(FileName);
			this.File = FileName;
		}
		/// <summary>
		/// Starts from the given e-mail target; the directory and FTP targets keep their defaults.
		/// </summary>
		public PublishingDirective(EmailMessage EmailMsg)
		{
			this._email = EmailMsg;
		}

		#endregion
		#region Private fields
		
		private EmailMessage _email = new EmailMessage();
		
		private DirectoryFileSaveDirective _dirSave = new DirectoryFileSaveDirective();
		
		private FTPDirective _ftpDirective = new FTPDirective();
		
		#endregion
		#region Public fields
		
		public string File {set; get;}

		/// <summary>
		/// These setters cast to the concrete classes, so assigning any other implementation throws
		/// InvalidCastException.
		/// </summary>
		public IEmailMessage EmaileDirective {
			set {_email = (EmailMessage)value;} 
			get {return _email;}
		}
		
		public IDirectoryPublishPoint DirectoryDirective {
			set{_dirSave =  (DirectoryFileSaveDirective)value;} 
			get{return _dirSave;}
		}
		
		public IFTPPublishPoint FTPDirective {
			set{_ftpDirective = (FTPDirective)value;}
			get{return _ftpDirective;}
		}

		public ISMSMessage SMSDirective { set; get; }
		public IWebPublishPoint WebDirective { set; get; }
		public ISharePoint SharePointDirective { set; get; }
		
		#endregion
		
		#region XML functions

		public string XML()
		{
			return "" + _email.XML + ObjectSerializer.ObjectFileDelimiter() + _dirSave.XML + ObjectSerializer.ObjectFileDelimiter() + _ftpDirective.XML;
		}

		/// <summary>
		/// Uses the path recorded by the file constructor or by an earlier Save(filename), and
		/// throws when no path has been recorded.
		/// </summary>
		public void Save()
		{
			if (File == null)
			{
				throw new Exception("File name not specified");
			}
			else
			{
				Save(File);
			}
		}
		public void Save(string filename)
		{
			System.IO.File.WriteAllText(filename, XML());
            this.File = filename;
		}
		private void Load(string filename)
		{
			if (System.IO.File.Exists(filename))
			{
                string contnt = System.IO.File.ReadAllText(filename);
				this.Deserialize(contnt);
			}
		}



		private void Deserialize(string XML)
		{
			PublishingDirective metadata = null;
			EmailMessage msg = null;
			DirectoryFileSaveDirective direcories = null;
			FTPDirective ftp = null;

			ArrayList directives = new ArrayList();

			// The text is split on the exact delimiter with empty pieces kept, so a piece's index,
			// not its content, decides its type: 0 is e-mail, 1 is directory, 2 is FTP. Any later
			// pieces are ignored.
			string[] pubDirs = XML.Split(new string[] {ObjectSerializer.ObjectFileDelimiter()}, StringSplitOptions.None);

			string metaXML = "";
			int i = 0;

			foreach (string dirCntnt in pubDirs)
			{
				// Whitespace-only pieces are skipped but still advance the index, which keeps
				// later sections at their expected positions.
				metaXML = dirCntnt.Trim();
				if (metaXML.Length > 0)
				{

					if (i == 0)
					{
						msg = (EmailMessage)ObjectSerializer.Deserialize(metaXML.ToString(), typeof(EmailMessage));
					}
					if (i == 1)
					{
						direcories = (DirectoryFileSaveDirective)ObjectSerializer.Deserialize(metaXML.ToString(), typeof(DirectoryFileSaveDirective));
					}
					if (i == 2)
					{
						ftp = (FTPDirective)ObjectSerializer.Deserialize(metaXML.ToString(), typeof(FTPDirective));
					}

					directives.Add(metadata);

				}
				i++;
			}


			if (msg != null)
			{
				EmaileDirective.Body = msg.Body;
				EmaileDirective.To = msg.To;
				EmaileDirective.CC = msg.CC;
				EmaileDirective.BCC = msg.BCC;
				EmaileDirective.Attachments = msg.Attachments;
				EmaileDirective.Subject = msg.Subject;
				EmaileDirective.FileDetails = msg.FileDetails;
                EmaileDirective.isEnabled = msg.isEnabled;
			}
			if (direcories != null)
			{
				DirectoryDirective.Location = direcories.Location;
				DirectoryDirective.FileDetails = direcories.FileDetails;
                DirectoryDirective.isEnabled = direcories.isEnabled;
			}
			// PWD is copied in its stored scrambled form rather than through Password. PortNumber
			// is not part of IFTPPublishPoint, so that copy goes through a cast to the concrete
			// class.
			if (ftp != null)
			{
				FTPDirective.isEnabled = ftp.isEnabled;
				FTPDirective.FileDetails = ftp.FileDetails;
				FTPDirective.Server = ftp.Server;
				FTPDirective.Username = ftp.Username;
				FTPDirective.PWD = ftp.PWD;
				FTPDirective.Folder = ftp.Folder;
				((FTPDirective)FTPDirective).PortNumber = ftp.PortNumber;
			}
            
		}
		#endregion
	}
}
