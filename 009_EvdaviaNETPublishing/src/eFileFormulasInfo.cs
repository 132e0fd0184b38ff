/*
 * Lists the formula handling choices, with alias names, and wraps one chosen choice with a display
 * label.
 */
using  System;
using  System.Xml.Serialization;

namespace  Evdavia.NET.Publishing
{
	namespace Interfaces
	{
		public enum eFileFormulas
		{
			PreserveFormulas,
			ConvertFormulas,
			// The names the publishing engine and the publishing window use.
			KeepAllFormulas = PreserveFormulas,
			Preserve = PreserveFormulas,
			Yes = PreserveFormulas,
			ConvertAllFormulasToStatic = ConvertFormulas
		}

		[Serializable()]
		[XmlRoot("eFileFormulasInfo")]
		public class eFileFormulasInfo
		{

			/// <summary>
			/// Aliases share their target's value, so Yes or KeepAllFormulas gives the preserve
			/// label; any value without a case gives an empty string.
			/// </summary>
			public string value
			{
				get
				{
					switch (fileFormulas)
					{
						case eFileFormulas.PreserveFormulas:
							return "Preserve all formulas";
						case eFileFormulas.ConvertFormulas:
							return "Convert all formulas to values";
						default:
							return "";
					}
				}
			}
			public eFileFormulas fileFormulas { set; get; }
			public eFileFormulasInfo()
			{}
			public eFileFormulasInfo(eFileFormulas Formulas)
			{
				fileFormulas = Formulas;
			}
		}
	}
}
