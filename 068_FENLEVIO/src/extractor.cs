using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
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
	public class Extractor
	{
		#region CONSTANTS

		internal const string SI_DEFINITION_EXT = "sidef";
		internal const string SI_OUTPUT_EXT = "return";
		internal const string SI_EOF_MARKER = "SI_EOF";
		internal const string SI_DESC_FILTER_PREFIX = "DESC*UDD,";
		internal const string SI_COMP_FILTER_PREFIX = "COMP*UDD,";
		internal const string SI_EMP_FILTER_PREFIX = "ALL**EMP,";
		
		private string _BaseInsightsDirectory
		{
			get
			{
				return Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData) + @"\Sage_Insight\";
			}
		}
		private string _InputInsightsDirectory	{ get { return _BaseInsightsDirectory + @"ReturnData\"; } }
		private string _OutputInsightsDirectory { get { return _BaseInsightsDirectory + @"SourceData\"; } }

		private string _RequestsDataFilePath	{ get { return _InputInsightsDirectory + @"reqtables" + ".sageinsight"; } }
		private string _InsightsRunningFilePath1 { get { return _InputInsightsDirectory + @"VPLIBX" + ".PAY"; } }
		private string _InsightsRunningFilePath2 { get { return _InputInsightsDirectory + @"VPLIBX" + ".vix"; } }

		private string _ExtractorCompleteFilePath { get { return _OutputInsightsDirectory + @"fd" + ".i"; } }
		private string _InsightsDescFilterFilePath { get { return _InputInsightsDirectory + @"filret_c.sageinsight"; } }
		private string _InsightsCompanyFilterFilePath { get { return _InputInsightsDirectory + @"filret_ci.sageinsight"; } }
		private string _InsightsEmployeeFilterFilePath { get { return _InputInsightsDirectory + @"filret_e" + ".sageinsight"; } }
		#endregion

		private Dictionary<string, Table> _Tables { get; set; }
		private bool _UseEncryption { get; set; }
		private string _EncryptionKey { get; set; }
		private List<string> _SupportedTables { get; set; }
		private string _DataPath { get; set; }
		private string _CompanyNumber { get; set; }


		#region CONSTRUCTORS

		public Extractor()
			: this("", false, "", "")
		{

		}

		public Extractor(string DataPath, bool UseEncryption, string EncryptionKey, string CompanyNumber)
		{
			_Tables = new Dictionary<string, Table>();

			_UseEncryption = UseEncryption;
			_EncryptionKey = EncryptionKey;
			_SupportedTables = this.GetSupportedTables();
			_DataPath = DataPath;
			_CompanyNumber = CompanyNumber;
		}

		#endregion

		#region PUBLIC METHODS

		public static SchemaColumn[] GetTableSchema(string table)
		{
			return Schema.FromEmbeddedResource().Tables.Where(aSchemaTable => aSchemaTable.TableName.ToUpper() == table.ToUpper()).FirstOrDefault().Columns;
		}

		public void AddTable(Table Table)
		{
			if (IsTableSupported(Table.Name))
			{
				_Tables.Add(Table.Name, Table);
			}
		}

		public void ExtractData()
		{
			if (_Tables.Count > 0)
			{
				_ClearInputMetaData();
				_ClearOutputFiles();

				_CreateInputFiles();

                _CallVIPApp(_DataPath, "VIPLIB02.acu");
                _ClearInputMetaData();
			}
		}

		public DataTable GetTable(string Name)
		{
			return _Tables[Name].GetDataTable(_OutputInsightsDirectory, _UseEncryption, _EncryptionKey);
		}

		public void ClearTemporaryFiles()
		{
			_ClearOutputFiles();
		}

		public bool IsTableSupported(string table)
		{
			return _SupportedTables.Contains(table);
		}

		public bool IsInsightsRunning()
		{
			return File.Exists(_InsightsRunningFilePath1) && File.Exists(_InsightsRunningFilePath2);
		}

		public static List<string> GetDataBaseTablesWithPotentialSchemaProblems()
		{
			List<string> result = new List<string>();

			foreach (SchemaTable aSchemaTable in Schema.FromEmbeddedResource().Tables)
			{
				int stringFieldsCount = 0;
				int numericFieldsCount = 0;
				int integerFieldsCount = 0;
				int dateFieldsCount = 0;
				int otherTypeFieldsCount = 0;

				foreach (SchemaColumn aSchemaColumn in aSchemaTable.Columns)
				{
					switch (aSchemaColumn.NativeTypeName)
					{
						case "CHAR":
							stringFieldsCount++;
							break;
						case "NUMERIC":
							numericFieldsCount++;
							break;
						case "SMALLINT":
							integerFieldsCount++;
							break;
						case "DATE":
							dateFieldsCount++;
							break;
						default:
							otherTypeFieldsCount++;
							break;
					}
				}

				double fieldsLength = (stringFieldsCount * 50) + (numericFieldsCount * (9 + 9 + 1)) + (integerFieldsCount * sizeof(short)) + (dateFieldsCount * (4 + 2 + 2)) + (otherTypeFieldsCount * 50);

				if (fieldsLength >= 8060d)
				{
					result.Add(aSchemaTable.TableName);
				}
			}

			return result;
		}

		public static string SummarizeDataBaseTableSchemaProblems()
		{
			string result = "";

			foreach (SchemaTable aSchemaTable in Schema.FromEmbeddedResource().Tables)
			{
				int stringFieldsCount = 0;
				int numericFieldsCount = 0;
				int integerFieldsCount = 0;
				int dateFieldsCount = 0;
				int otherTypeFieldsCount = 0;

				foreach (SchemaColumn aSchemaColumn in aSchemaTable.Columns)
				{
					switch (aSchemaColumn.NativeTypeName)
					{
						case "CHAR":
							stringFieldsCount++;
							break;
						case "NUMERIC":
							numericFieldsCount++;
							break;
						case "SMALLINT":
							integerFieldsCount++;
							break;
						case "DATE":
							dateFieldsCount++;
							break;
						default:
							otherTypeFieldsCount++;
							break;
					}
				}

				double fieldsLength = (stringFieldsCount * 50) + (numericFieldsCount * (9 + 9 + 1)) + (integerFieldsCount * sizeof(short)) + (dateFieldsCount * (4 + 2 + 2)) + (otherTypeFieldsCount * 50);

				if (fieldsLength >= 8060d)
				{
					result += "Table [" + aSchemaTable.TableName + "] requires approx. " + fieldsLength + " bytes per row." + Environment.NewLine;
					result += "Strings: " + (stringFieldsCount * 50) + " bytes (" + stringFieldsCount + " columns)" + Environment.NewLine;
					result += "Numerics: " + (numericFieldsCount * (9 + 9 + 1)) + " bytes (" + numericFieldsCount + " columns)" + Environment.NewLine;
					result += "Integers: " + (integerFieldsCount * sizeof(short)) + " bytes (" + integerFieldsCount + " columns)" + Environment.NewLine;
					result += "Dates: " + (dateFieldsCount * (4 + 2 + 2)) + " bytes (" + dateFieldsCount + " columns)" + Environment.NewLine;
					result += "Others: " + (otherTypeFieldsCount * 50) + " bytes (" + otherTypeFieldsCount + " columns)" + Environment.NewLine;
					result += Environment.NewLine;
				}
			}

			return result;
		}

		public static string SummarizeDataBaseTableSchema(string tableName)
		{
			SchemaTable aSchemaTable = Schema.FromEmbeddedResource().Tables.Where(aSchemaTable2 => aSchemaTable2.TableName.ToUpper() == tableName.ToUpper()).FirstOrDefault();

			if (aSchemaTable == null)
			{
				throw new Exception("Table [" + tableName + "] not found in schema file");
			}

			double numberOfStringBytes = 0d;
			double numberOfNumericBytes = 0d;
			double numberOfIntegerBytes = 0d;
			double numberOfDateTimeBytes = 0d;
			double totalBytes = 0d;
			
			foreach (SchemaColumn aSchemaColumn in aSchemaTable.Columns)
			{
				switch (aSchemaColumn.NativeTypeName)
				{
					case "CHAR":
						numberOfStringBytes = numberOfStringBytes + 50;
						totalBytes = totalBytes + 50;
						break;
					case "NUMERIC":
						numberOfNumericBytes = numberOfNumericBytes + (9 + 9 + 1);
						totalBytes = totalBytes + (9 + 9 + 1);
						break;
					case "SMALLINT":
						numberOfIntegerBytes = numberOfIntegerBytes + sizeof(short);
						totalBytes = totalBytes + sizeof(short);
						break;
					case "DATE":
						numberOfDateTimeBytes = numberOfDateTimeBytes + (4 + 2 + 2);
						totalBytes = totalBytes + (4 + 2 + 2);
						break;
					default:
						totalBytes = totalBytes + 100;
						break;
				}
			}

			string tableSchema = "Table [" + tableName + "] requires approx. " + totalBytes + " bytes per row." + Environment.NewLine;
			tableSchema += "Strings: " + numberOfStringBytes + " bytes " + Environment.NewLine;
			tableSchema += "Numerics: " + numberOfNumericBytes + " bytes " + Environment.NewLine; 
			tableSchema += "Integers: " + numberOfIntegerBytes + " bytes " + Environment.NewLine;
			tableSchema += "Dates: " + numberOfDateTimeBytes + " bytes ";

			return tableSchema;
		}
		#endregion

		#region PRIVATE METHODS

		private void _CreateInputFiles()
		{
			File.WriteAllText(_InsightsDescFilterFilePath, SI_DESC_FILTER_PREFIX + _CompanyNumber + @",");
			File.WriteAllText(_InsightsCompanyFilterFilePath, SI_COMP_FILTER_PREFIX + _CompanyNumber + @",");
			File.WriteAllText(_InsightsEmployeeFilterFilePath, SI_EMP_FILTER_PREFIX + _CompanyNumber + @",");

			string aStringToWrite = "";

			foreach (Table aTable in _Tables.Values)
			{
				aTable.CreateInputFile(_InputInsightsDirectory);
				aStringToWrite += aTable.Name + Environment.NewLine;
			}

			if (!string.IsNullOrEmpty(aStringToWrite))
			{
				File.WriteAllText(_RequestsDataFilePath, aStringToWrite);
			}
		}

		private void _CallVIPApp(string Directory, string ACUFile)
		{
            using (Process VIPApp = Process.Start(new ProcessStartInfo()
            {
                CreateNoWindow= true,
                UseShellExecute = false,
                FileName = Directory + @"\wrun32.exe",
                WorkingDirectory = Directory,
                WindowStyle = ProcessWindowStyle.Normal,
                Arguments = @"-s -c cblconfi " + ACUFile
            }))
            {
                while (!VIPApp.HasExited)
                {
                    VIPApp.WaitForExit();
                }
            }
		}

		private void _ClearInputMetaData()
		{
			foreach (string aSIDefinitionFilePath in Directory.GetFiles(_InputInsightsDirectory, "*." + SI_DEFINITION_EXT))
			{
				File.Delete(aSIDefinitionFilePath);
			}

			if (File.Exists(_RequestsDataFilePath))
			{
				File.Delete(_RequestsDataFilePath);
			}

			if (File.Exists(_InsightsDescFilterFilePath))
			{
				File.Delete(_InsightsDescFilterFilePath);
			}

			if (File.Exists(_InsightsCompanyFilterFilePath))
			{
				File.Delete(_InsightsCompanyFilterFilePath);
			}

			if (File.Exists(_InsightsEmployeeFilterFilePath))
			{
				File.Delete(_InsightsEmployeeFilterFilePath);
			}
		}

		private void _ClearOutputFiles()
		{
			foreach (string aSIOutputFilePath in Directory.GetFiles(_OutputInsightsDirectory, "*." + SI_OUTPUT_EXT))
			{
				File.Delete(aSIOutputFilePath);
			}

			if (File.Exists(_ExtractorCompleteFilePath))
			{
				File.Delete(_ExtractorCompleteFilePath);
			}
		}
		#endregion

		internal List<string> GetSupportedTables()
		{
			return new List<string>()
			{		
				"BIM_ALLJCDESC",
				"CO_INFO_DESC",
				"CO_INFO_FIXED",
				"CO_PUB_HOLIDAY",
				
				"DESC_ANALYSIS1",	
				"DESC_ANALYSIS2",	
				"DESC_AREA",
				"DESC_BANK",
				"DESC_BENFITFUND",
				"DESC_BLOODGROUP",
				"DESC_BRANCH",
				"DESC_CAH_AUTH",
				"DESC_CAH_TYPE",
				"DESC_CATEGORY",
				"DESC_COSTCENTRE",
				"DESC_COSTDEPT",
				"DESC_COUNTRY",
				"DESC_DEPARTMENT",
				"DESC_DIVISION",
				"DESC_ESS_GROUP",
				"DESC_ETHNICGRP",
				"DESC_EVALUATOR",
				"DESC_EVAL_RATIN",
				"DESC_EXAMN_RSLT",
				"DESC_FIN_INST",
				"DESC_GEN_DESC",
				"DESC_GEN_RATING",
				"DESC_GEN_TYPE",
				"DESC_GHA_NATURE_EMPL",
				"DESC_INTRVIEWER",	
				"DESC_INT_EXPLN",
				"DESC_INT_REASON",
				"DESC_INT_RESULT",
				"DESC_INT_TYPE",
				"DESC_ITEMS_DESC",
				"DESC_ITEMS_TYPE",
				"DESC_JCLEV1ONLY",
				"DESC_JCLEVEL1",
				"DESC_JCLEVEL2",
				"DESC_JCLEVEL3",
				"DESC_JCLEVEL4",
				"DESC_JCLEVEL5",
				"DESC_JOBGENERAL",
				"DESC_JOBGRADE",
				"DESC_JOBLEVEL",			
				"DESC_JOBSKILLS",	
				"DESC_JOBTASKS",	
				"DESC_JOBTITLE",	
				"DESC_JOB_EXP",		
				"DESC_JOB_QUALIF",	
				"DESC_LEAVETYPE",	
				"DESC_LVE_REASON",	
				"DESC_MANAGER",		
				"DESC_MED_INJURY",	
				"DESC_MED_REASON",	
				"DESC_MEMB_ORG",	
				"DESC_MEMB_STAT",	
				"DESC_MEMB_TYPE",	
				"DESC_MUNICIPALITY",
				"DESC_OID_REASON",	
				"DESC_OWNCODE",		
				"DESC_PACKAGE",		
				"DESC_PACK_AUTH",			
				"DESC_PACK_REASN",	
				"DESC_PAYPOINT",	
				"DESC_PAYSCALE",	
				"DESC_PRB_RATING",	
				"DESC_PROB_DESC",			
				"DESC_PROB_TYPE",	
				"DESC_PSDISPLAY",	
				"DESC_QUAL_DESC",	
				"DESC_QUAL_FACIL",	
				"DESC_QUAL_PROV",	
				"DESC_QUAL_TYPE",	
				"DESC_RELATION",	
				"DESC_RELIGION",	
				"DESC_REMH_AUTH",	
				"DESC_REMH_REASN",			
				"DESC_RPL_DESC",	
				"DESC_RPL_RESULT",	
				"DESC_RPL_TYPE",	
				"DESC_RSCCODE",		
				"DESC_SEC_CLEAR",	
				"DESC_SKIL_GROUP",	
				"DESC_SKIL_PRIOR",		
				"DESC_STRATPRIOR",
				"DESC_TRANS_CODE",	
				"DESC_TRN_COURSE",			
				"DESC_TRN_FACILT",	
				"DESC_TRN_PROV",	
				"DESC_TRN_TYPE",	
				"DESC_VEH_GRADE",	
				"DESC_VEH_MAKE",	
				"DESC_VEH_MODEL",			
				"DESC_V_INC_DESC",	
				"DESC_V_INC_TYPE",	
				"DESC_WORKADDRES",	
				"DESC_WORKPLACE",
				"DESC_ZONECODE",

				"EMP_AUDITTRAIL",	
				"EMP_CAH_TRANSAC",	
				"EMP_CONTACTINFO",	
				"EMP_COSTCENTRE",	
				"EMP_EQUITY_HIST",	
				"EMP_EQUITY_INFO",	
				"EMP_INFO_FIXED",	
				"EMP_INT_TRANSAC",	
				"EMP_ITEMS_TRNS",	
				"EMP_LVE_INFO",		
				"EMP_LVE_TRANSAC",	
				"EMP_MEMB_TRNS",	
				"EMP_POSIT_INFO",	
				"EMP_QUAL_TRANS",	
				"EMP_RATES_INCR",	
				"EMP_RPL_TRANSAC",	
				"EMP_TRN_TRANSAC",
				"EMP_TOTALS",
				"EMP_JC_TRANSAC",
				"EMP_EARNINGS",
				"EMP_EARN_PP_MTD",

				"CO_LVELINE_DESC",
				
				"BIM_ALLSHORT",
				"BIM_ALLDATA"
			};
		}
	}
}
