/*
 * Converts objects to and from XML strings with XmlSerializer, and supplies the delimiter that
 * separates the sections of a directive file.
 */
using System;
using System.Xml.Serialization;
using System.IO;
namespace Evdavia.NET.Publishing
{
    public abstract class ObjectSerializer
	{
		
		public static string Serialize(object objSave, Type objType)
		{
			XmlSerializer ser = new XmlSerializer(objType);
			StringWriter xml = new StringWriter();
			ser.Serialize(xml,objSave);
			return xml.ToString();
		}
		public static object Deserialize(string XML, Type objType)
		{
			XmlSerializer ser = new XmlSerializer(objType);
			StringReader sr = new StringReader(XML);
			object returnedObj = ser.Deserialize(sr);
			
			// XmlSerializer builds EmailSettings and FTPDirective through constructors that set
			// version 2. The checks below set 1 when the XML has no DefinitionVersion opening tag,
			// found by a case-insensitive text search, so the ASCII scrambler reads the password.
			if (objType == typeof(EmailSettings))
			{
				if (returnedObj != null)
				{
					if (string.Equals(XML, string.Empty) == false)
					{
						EmailSettings es = (EmailSettings)returnedObj;
						if (XML.ToUpper().Contains("<DEFINITIONVERSION") == false)
						{
							es.DefinitionVersion = "1";
						}
					}
				}
			}
			if (objType == typeof(FTPDirective))
			{
				if (returnedObj != null)
				{
					if (string.Equals(XML, string.Empty) == false)
					{
						FTPDirective es = (FTPDirective)returnedObj;
						if (XML.ToUpper().Contains("<DEFINITIONVERSION") == false)
						{
							es.DefinitionVersion = "1";
						}
					}
				}
			}			
			return returnedObj;
		}


		public static string ObjectFileDelimiter()
		{
			// A blank line, a pipe, then another blank line; PublishingDirective both joins and
			// splits its sections with this same string.
			return Environment.NewLine + Environment.NewLine + "|" + Environment.NewLine + Environment.NewLine;
		}
	}
}
