/*
 * Lists the output file formats, with alias names, and wraps one chosen format with a display
 * label.
 */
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
			HTML,
			CSV,
			Access2003,
			Access2007,
			// The names the publishing engine and the publishing window use for the formats above.
			Excel2003 = Excel97,
			xls97_2000 = Excel97,
			xlsx = Excel2007,
			xlsm = Excel2007Macros,
			pdf = PDF,
			xlsxmht = MHT,
			html = HTML
		}

		[Serializable()]
		[XmlRoot("eFileFormatInfo")]
		public class eFileFormatInfo
		{

			/// <summary>
			/// Gives the display label for the wrapped format. HTML, Access2003 and Access2007 have
			/// no case and return an empty string. An alias such as xlsx shares Excel2007's value,
			/// so it gets the Excel Workbook label.
			/// </summary>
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
						case eFileFormat.CSV:
							return "CSV (Comma delimited) (*.csv)";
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
