using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Serialization;
using System.Linq;

#pragma warning disable 169
#pragma warning disable 0108
#pragma warning disable 162
#pragma warning disable 219
namespace FENLEVIO
{
	internal static class Functions
	{
		private const int keysize = 256;

		internal static string Encrypt(string plainText, string passPhrase)
		{
			var plainBytes = Encoding.UTF8.GetBytes(plainText);
			using (var password = new PasswordDeriveBytes(passPhrase, null))
			{
				var keyBytes = password.GetBytes(keysize/8);
				using (var rijndael = new RijndaelManaged())
				{
					rijndael.Mode = CipherMode.CBC;
					using (var encryptor = rijndael.CreateEncryptor(keyBytes, initVectorBytes))
					{
						using (var memoryStream = new MemoryStream())
						{
							using (var cryptoStream = new CryptoStream(memoryStream, encryptor, CryptoStreamMode.Write))
							{
								cryptoStream.Write(plainBytes, 0, plainBytes.Length);
								cryptoStream.FlushFinalBlock();
								return Convert.ToBase64String(memoryStream.ToArray());
							}
						}
					}
				}
			}
		}

		internal static string Decrypt(string cipherText, string passPhrase)
		{
			try
			{
				var cipherTextBytes = Convert.FromBase64String(cipherText);
				using (var password = new PasswordDeriveBytes(passPhrase, null))
				{
					var keyBytes = password.GetBytes(keysize/8);
					using (var rijndael = new RijndaelManaged())
					{
						rijndael.Mode = CipherMode.CBC;
						using (var decryptor = rijndael.CreateDecryptor(keyBytes, initVectorBytes))
						{
							using (var memoryStream = new MemoryStream(cipherTextBytes))
							{
								using (var cryptoStream = new CryptoStream(memoryStream, decryptor, CryptoStreamMode.Read))
								{
									var plainTextBytes = new byte[cipherTextBytes.Length];
									var decryptedByteCount = cryptoStream.Read(plainTextBytes, 0, plainTextBytes.Length);
									return Encoding.UTF8.GetString(plainTextBytes, 0, decryptedByteCount);
								}
							}
						}
					}
				}
			}
			catch (FormatException ex)
			{
				return "";
			}
		}

		private static readonly byte[] initVectorBytes = Encoding.ASCII.GetBytes("tu89geji340t89u2");
	}

	public class DatabaseSchemaExtractor
	{
		private string _connectionString = null;

		public DatabaseSchemaExtractor(string connectionString)
		{
			_connectionString = connectionString;
		}

		public Schema GetSchema()
		{
			List<SchemaTable> schemaTableList = new List<SchemaTable>();
			Extractor extractor = new Extractor();

			foreach (string supportedTableName in extractor.GetSupportedTables())
			{
				KeyValuePair<string, string>[] tableColumns = GetTableColumns(supportedTableName);
				DataTable aDataTable = new DataTable(supportedTableName);

				foreach (KeyValuePair<string, string> tableColumn in tableColumns)
				{
					string aColumnName = tableColumn.Key;
					string aColumnTypeName = tableColumn.Value;
					System.Type aColumnType = GetTypeFromTypeName(aColumnTypeName);

					DataColumn columnToAdd = new DataColumn(aColumnName, aColumnType);
					columnToAdd.Caption = aColumnTypeName;

					aDataTable.Columns.Add(columnToAdd);
				}

				schemaTableList.Add(new SchemaTable(supportedTableName, aDataTable));
			}

			return new Schema() { Tables = schemaTableList.ToArray() };
		}

		private System.Type GetTypeFromTypeName(string typeName)
		{
			System.Type result = null;

			switch (typeName)
			{
				case "SMALLINT":
					result = typeof(int);
					break;
				case "INT":
					result = typeof(int);
					break;
				case "INTEGER":
					result = typeof(int);
					break;

				case "NUMERIC":
					result = typeof(double);
					break;
				case "DECIMAL":
					result = typeof(double);
					break;
				case "SINGLE":
					result = typeof(double);
					break;
				case "DOUBLE":
					result = typeof(double);
					break;

				case "MONEY":
					result = typeof(decimal);
					break;

				case "CHAR":
					result = typeof(string);
					break;
				case "VARCHAR":
					result = typeof(string);
					break;

				case "WCHAR":
					result = typeof(string);
					break;
				case "VARWCHAR":
					result = typeof(string);
					break;

				case "DATE":
					result = typeof(DateTime);
					break;
				case "DATETIME":
					result = typeof(DateTime);
					break;

				default:
					//This should serve as a catch all for any cases I missed or for future cases that we don't know exist;
					result = typeof(string);
					break;
			}

			return result;
		}

		private KeyValuePair<string, string>[] GetTableColumns(string tableName)
		{
			List<KeyValuePair<string, string>> tableColumnsList = new List<KeyValuePair<string, string>>();
			System.Data.Odbc.OdbcConnection ODBCConnection = new System.Data.Odbc.OdbcConnection(_connectionString);
			ODBCConnection.Open();
			DataTable tableColumns = ODBCConnection.GetSchema("Columns", new string[] { "", null, tableName, null });

			foreach (DataRow row in tableColumns.Rows)
			{
				tableColumnsList.Add(new KeyValuePair<string, string>(row["COLUMN_NAME"].ToString(), row["TYPE_NAME"].ToString()));
			}

			return tableColumnsList.ToArray();
		}
	}

	public class DatabaseSchemaWriter
	{
		private DatabaseSchemaExtractor _databaseSchemaExtractor = null;

		#region CONSTRUCTORS

		public DatabaseSchemaWriter(string databaseConnectionString)
		{
			_databaseSchemaExtractor = new DatabaseSchemaExtractor(databaseConnectionString);
		}

		#endregion

		#region PUBLIC METHODS
		public void WriteToXmlFile(string outputXmlFilePath)
		{
			Schema aSchema = _databaseSchemaExtractor.GetSchema();
			XmlSerializer xmlSerializer = new XmlSerializer(typeof(Schema));

			using (StreamWriter aStreamWriter = new StreamWriter(outputXmlFilePath))
			{
				xmlSerializer.Serialize(aStreamWriter, aSchema);
			}
		}

		#endregion
	}
}
