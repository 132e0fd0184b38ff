using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Xml.Serialization;
using System.Linq;

#pragma warning disable 169
#pragma warning disable 0108
#pragma warning disable 162
#pragma warning disable 219
namespace FENLEVIO
{
	#region SCHEMA OBJECTS

	public class Schema
	{
		public static Schema FromXmlFile(string xmlSchemaFile)
		{
			return GetSchemaFromText(File.ReadAllText(xmlSchemaFile));
		}

		public static Schema FromEmbeddedResource()
		{
			string manifestResourceName = Assembly.GetExecutingAssembly().GetManifestResourceNames().Where(x => x.EndsWith("schema.xml")).FirstOrDefault();

			if (!string.IsNullOrEmpty(manifestResourceName))
			{
				using (Stream stream = Assembly.GetExecutingAssembly().GetManifestResourceStream(manifestResourceName))
				{
					using (StreamReader reader = new StreamReader(stream))
					{
						string xmlText = reader.ReadToEnd();
						return GetSchemaFromText(xmlText);
					}
				}
			}

			throw new Exception("No schema.xml file was embedded in assembly");
		}
		
		private static Schema GetSchemaFromText(string schemaXmlText)
		{
			XmlSerializer xmlSerializer = new XmlSerializer(typeof(Schema));
			StringReader stringReader = new StringReader(schemaXmlText);
			Schema outputSchema = (Schema)xmlSerializer.Deserialize(stringReader);
			stringReader.Close();
			return outputSchema;
		}

		public SchemaTable[] Tables { get; set; }
	}

	public class SchemaColumn
	{
		public SchemaColumn() { }
		public SchemaColumn(DataColumn dataColumn)
		{
			ColumnName = dataColumn.ColumnName;
			ColumnTypeName = dataColumn.DataType.ToString();
			NativeTypeName = dataColumn.Caption;
		}
		public string ColumnName { get; set; }
		public string ColumnTypeName { get; set; }
		public string NativeTypeName { get; set; }
		public System.Type Type
		{ 
			get 
			{
                return System.Type.GetType(ColumnTypeName);
            }
		}
	}

	public class SchemaTable
	{
		public SchemaTable(){}
		public SchemaTable(string tableName, DataTable dataTableContainingAllTableColumns)
		{
			TableName = tableName;
			List<SchemaColumn> subSchemaColumnList = new List<SchemaColumn>();
			
			for (int i = 0; i < dataTableContainingAllTableColumns.Columns.Count; i++)
			{
				subSchemaColumnList.Add(new SchemaColumn(dataTableContainingAllTableColumns.Columns[i]));
			}

			Columns = subSchemaColumnList.ToArray();
		}
		public string TableName { get; set; }		
        public SchemaColumn[] Columns { get; set; }
	}
	#endregion
}
