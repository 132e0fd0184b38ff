using  System;
using  System.Xml.Serialization;

namespace  Evdavia.NET.Publishing
{
	namespace Interfaces
	{
		public enum eFileFormat
		{
			Excel97,
			Excel2007,
			Excel2007Macros,
			PDF,
			MHT,
			HTML
		}

		[Serializable()]
		[XmlRoot("eFileFormatInfo")]
		public class eFileFormatInfo
		{

			public string value
			{
				get
				{
					switch (fileFormat)
					{
						case eFileFormat.Excel97:
							return "Excel 97-2003 Workbook (*.xls)";
						case eFileFormat.Excel2007:
							return "Excel Workbook (*.xlsx)";
						case eFileFormat.Excel2007Macros:
							return "Excel Macro-Enabled Workbook (*.xlsm)";
						case eFileFormat.PDF:
							return "PDF (*.pdf)";
						case eFileFormat.MHT:
							return "MHTML (*.mht)";
						default:
							return "";
					}
				}
			}

			public eFileFormat fileFormat { set;get;}

			public eFileFormatInfo()
			{}

			public eFileFormatInfo(eFileFormat Format)
			{
				fileFormat = Format;
			}
		}
	}
}
