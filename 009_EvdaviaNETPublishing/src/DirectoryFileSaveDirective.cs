/*
 * Holds a directory publishing target (location, enabled flag, output file details) and renders
 * itself as XML through ObjectSerializer.
 */
using System;
using  Evdavia.NET.Publishing.Interfaces;
using System.Xml.Serialization;

namespace Evdavia.NET.Publishing
{
	[Serializable()]
	[XmlRoot("DirectoryFileSaveDirective")]
	public class DirectoryFileSaveDirective : IDirectoryPublishPoint
	{
		private FileOutput _FileDetails = new FileOutput();
		private bool _isEnabled;
		
		public string Location {set; get;}
		public bool isEnabled {get{return _isEnabled;} set{_isEnabled = value;}}
		public FileOutput FileDetails { set{_FileDetails = value;} get{return _FileDetails;}}
		
		/// <summary>
		/// XmlSerializer leaves this read-only property out of the text it produces;
		/// PublishingDirective writes that text as the second file section.
		/// </summary>
		public string XML
		{
			get
			{
				return ObjectSerializer.Serialize(this,typeof(DirectoryFileSaveDirective));
			}
		}

	}
}
