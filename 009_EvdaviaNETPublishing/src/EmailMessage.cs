/*
 * Carries an e-mail publishing target: recipients, subject, body, attachments, enabled flag and
 * file output details. It serializes itself to XML, and PublishingDirective writes that text as
 * the first section of a directive file.
 */
using System;
using System.Xml.Serialization;
using  Evdavia.NET.Publishing.Interfaces;

	namespace Evdavia.NET.Publishing
{

	[Serializable()]
	[XmlRoot("EmailMessage")]
    public class EmailMessage : IEmailMessage
    {
		public string To {set; get;}
		public string CC {set; get;}
		public string BCC {set; get;}
		public string Subject {set; get;}
		public string Body {set; get;}
		public string Attachments {set; get;}
		
		private bool _isEnabled;
		public bool isEnabled {get{return _isEnabled;} set{_isEnabled = value;}}
		public string XML
		{
			get
			{
				return ObjectSerializer.Serialize(this,typeof(EmailMessage));
			}
		}
		private FileOutput _FileDetails = new FileOutput();
		public FileOutput FileDetails { set{_FileDetails = value;} get{return _FileDetails;}}

    }
}
