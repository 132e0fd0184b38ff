/*
 * Names the output file and holds its format, its formula handling and its separate-distribution
 * flag; the e-mail, directory and FTP targets use it as FileDetails.
 */
using System;
using Evdavia.NET.Publishing.Interfaces;
using  System.Xml.Serialization;

	namespace Evdavia.NET.Publishing
{

	[Serializable()]
	[XmlRoot("FileOutput")]
	public class FileOutput : IFileOutput
	{
		public string FileName { set; get; }
		public eFileFormatInfo Format { set; get; }
		public bool DistributeSeparateDocs { set; get; }
		public eFileFormulasInfo Formulas { set; get; }
	}
}
