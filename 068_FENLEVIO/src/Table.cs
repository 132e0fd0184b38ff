using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Linq;

#pragma warning disable 169
#pragma warning disable 0108
#pragma warning disable 162
#pragma warning disable 219
namespace FENLEVIO
{
	#region TABLE OBJECT

	public class Table
	{
		public string Name { get; set; }
		public List<Field> Fields { get; set; }

		public Table()
		{
			Fields = new List<Field>();
		}

		public Table(string Name)
			: this()
		{
			this.Name = Name;
		}

		internal void CreateInputFile(string BasePath)
		{
			string StillWorkingFile = BasePath + Name + "." + Extractor.SI_DEFINITION_EXT;
			
			File.WriteAllText(StillWorkingFile, _GetSIFieldData());
		}
		
		private object GetCorrectlyTypedFieldValueFromTextValue(System.Type columnType, string fieldValueAsText)
		{
			if (new Type[]{typeof(Int16), typeof(Int32), typeof(Int64)}.Contains(columnType))
			{
				Int64 anInt64;

				if(Int64.TryParse(fieldValueAsText, out anInt64))
				{
					return Convert.ChangeType(anInt64, columnType);
				}
				
				double aDouble;

				if(double.TryParse(fieldValueAsText, System.Globalization.NumberStyles.Float | System.Globalization.NumberStyles.AllowThousands, System.Globalization.CultureInfo.InvariantCulture, out aDouble))
				{
					return Convert.ChangeType(Convert.ToInt64(aDouble), columnType);
				}

				return 0;
			}

			if (new Type[] { typeof(Single), typeof(Double), typeof(float) }.Contains(columnType))
			{
				double aDouble;

				if (double.TryParse(fieldValueAsText, System.Globalization.NumberStyles.Float | System.Globalization.NumberStyles.AllowThousands, System.Globalization.CultureInfo.InvariantCulture, out aDouble))
				{
					return aDouble;
				}

				return 0;
			}

			if (columnType == typeof(DateTime))
			{
				DateTime dateValue;

				if (DateTime.TryParseExact(fieldValueAsText, "yyyy-MM-dd", System.Globalization.CultureInfo.InvariantCulture, System.Globalization.DateTimeStyles.None, out dateValue))
				{
					if (dateValue >= new System.DateTime(1753, 1, 1))
					{
						return dateValue;
					}
					else
					{
						return new System.DateTime(1900, 1, 1);
					}
				}
				else
				{
					return new System.DateTime(1900, 1, 1);
				}
			}

			return fieldValueAsText;
		}

		internal DataTable GetDataTable(string BasePath, bool UseEncryption, string EncryptionKey)
		{
			string SIOutputFileName = BasePath + Name + ".return";

			DataTable theDataTableToReturn = new DataTable(Name);
			SchemaTable TheSchemaTable = Schema.FromEmbeddedResource().Tables.Where(aSchemaTable => aSchemaTable.TableName.ToUpper() == Name.ToUpper()).FirstOrDefault();

			if (TheSchemaTable == null)
			{
				throw new Exception("Table [" + Name + "] not found in schema file");
			}

			//Add the columns to the DataTable
			foreach (Field aField in Fields)
			{
				SchemaColumn SchemaColumn = TheSchemaTable.Columns.Where(aSchemaColumn => aSchemaColumn.ColumnName.ToUpper() == aField.Name.ToUpper()).FirstOrDefault();

				if (SchemaColumn == null)
				{
					throw new Exception("Column [" + aField.Name + "] for table + [" + Name + "] not found in schema file");
				}

				theDataTableToReturn.Columns.Add(aField.Name, SchemaColumn.Type);
			}

			//Read the File output and add data to returning DataTable
			string fileText = SIOutputFileName;
			string[] lines = File.ReadAllLines(fileText);

			foreach (string line in lines)
			{
				string aLine = line;

				if (UseEncryption)
				{
					aLine = Functions.Decrypt(line, EncryptionKey);
				}

				aLine = aLine.Replace("|"+Extractor.SI_EOF_MARKER, "");

				string[] lineArray = aLine.Split('|');
				
				if (lineArray.Length != this.Fields.Count)
				{
					throw new Exception("FENLEVIO: Field count mismatch in table " + this.Name);
				}

				List<object> aDataTableRow = new List<object>();

				for (int i = 0; i < lineArray.Length; i++)
				{
					string aFieldValueAsText = lineArray[i];

					try
					{
						aDataTableRow.Add(GetCorrectlyTypedFieldValueFromTextValue(theDataTableToReturn.Columns[i].DataType, aFieldValueAsText));
					}
					catch (Exception ex)
					{
						throw new Exception("Data Conversion Error:" + Environment.NewLine + "Table Name: " + this.Name + ", Column Name: " + theDataTableToReturn.Columns[i].ColumnName + ", Value: " + lineArray[i] + ", Column DataType: " + theDataTableToReturn.Columns[i].DataType.ToString());
					}
				}

				theDataTableToReturn.Rows.Add(aDataTableRow.ToArray());
			}

			return theDataTableToReturn;
		}

		private string _GetSIFieldData()
		{
			string result = "";

			foreach (Field aField in this.Fields)
			{
				result += aField.Name + "," + Environment.NewLine;
			}

			result = result + Extractor.SI_EOF_MARKER + @",";

			return result;
		}
	}
	#endregion
}
