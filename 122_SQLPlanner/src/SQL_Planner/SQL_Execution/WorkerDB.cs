using ADODB;
using Evdavia.UNISQL.GUI;
using SQL_Planner.SQL_Patterns.DatabasePatterns;
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.Odbc;
using System.Reflection;
using VistaDB.DDA;
using VistaDB.Provider;

namespace SQL_Planner.SQL_Execution
{
	internal class WorkerDB
	{
		private string _workerADODBConnStr; 
		private string _workerVistaDbFile;

		private System.Data.Common.DbConnection _conn;

		public bool Interactive { get; set; }
		public fmProgress ProgressForm { get; set; }

		/// <summary>
		/// DBType is fixed, so the DBType checks in this class always take their non-ACCESS branch.
		/// </summary>
		public string DBType { get { return "VISTADB";} }

		public WorkerDB(string dbType)
		{
			CreateWorkerDB();
		}

		/// <summary>
		/// Kills the worker database permanantly
		/// </summary>
		public void Delete()
		{
			try
			{
				// Close errors are ignored so that the file delete below is still attempted.
				_conn.Close();
			}
			catch { }

			// The file is deleted only after the connection is closed, since an open database file
			// cannot be removed.
			if (System.IO.File.Exists(_workerVistaDbFile))
			{
				System.IO.File.Delete(_workerVistaDbFile);
			}

		}


		string GetTempFilePath()
		{
			string tempDataFolder = System.Environment.GetFolderPath(System.Environment.SpecialFolder.LocalApplicationData);
			tempDataFolder += @"\Evdavia (Pty) Ltd\TempFiles";
			return tempDataFolder;
		}

		/// <summary>
		/// Deletes worker database files that are at least 4 hours old
		/// </summary>
		private void DeleteAnyOldDBAndTempFiles()
		{
			string tempFileLocation = GetTempFilePath(); 
			System.IO.DirectoryInfo dir = new System.IO.DirectoryInfo(tempFileLocation);

			System.IO.FileInfo[] files = dir.GetFiles();
			foreach (System.IO.FileInfo file in files)
			{
                if ((file.Name.StartsWith("alcworker_")) && (file.Name.EndsWith(".vdb6")))
				{
					// Age is measured from the file's creation time. Files under 4 hours old are
					// left alone, since they may belong to a worker that is still running.
					TimeSpan t = System.DateTime.Now - file.CreationTime;

					if (t.TotalHours >= 4)
					{
						try
						{
							// A file that cannot be deleted, for example one still open elsewhere,
							// is skipped.
							file.Delete();
						}
						catch { }
					}
				}
			}
		}



		private void CreateWorkerDB()
		{
			try
			{
				// Cleanup runs before the folder is created, so on the first run GetFiles throws
				// for a missing directory. Any cleanup error is ignored so that creation can go
				// on.
				DeleteAnyOldDBAndTempFiles();
			}
			catch { }

			string tempFileLocation = GetTempFilePath(); 
			if (!System.IO.Directory.Exists(tempFileLocation))
			{
				System.IO.Directory.CreateDirectory(tempFileLocation);
			}

            try
            {
				// The file name uses the current tick count, so each worker gets its own file. It
				// also matches the "alcworker_*.vdb6" pattern that the cleanup of old files looks
				// for.
				_workerVistaDbFile = tempFileLocation + @"\alcworker_" + System.DateTime.Now.Ticks.ToString() + ".vdb6";

                // Open DDA
                VistaDB.DDA.IVistaDBDDA DDA = VistaDB.DDA.VistaDBEngine.Connections.OpenDDA();

                // DataBase
                string DatabaseName = this._workerVistaDbFile;

                // Page Size
                int PageSize = 16;

                // CreateDatabase
                DDA.CreateDatabase(DatabaseName, true, null, PageSize, 0, false);

                // Close DDA
                DDA.Dispose();

				_conn = new VistaDB.Provider.VistaDBConnection();
				_conn.ConnectionString = "Data Source='" + _workerVistaDbFile + "'";
				_conn.Open();
			}

			catch (Exception ex)
			{
				// Check for type initializer error and broadcast inner exception instead
				string msg = "Failed to create VistaDB database\r\n\r\nError: " + ex.Message.ToString();
				// For this exception type the outer message alone says little, so the inner
				// exception's message is added to the text.
				if (ex is System.Reflection.TargetInvocationException)
				{
					msg += "\r\n\r\n" + (ex.InnerException).Message;
				}

				// Creation failures are always rethrown as a plain Exception carrying only the
				// message text.
				throw new Exception(msg);
			}
			
			
		}

		/// <summary>
		/// Creates a table for each distinct table named in the selected fields and inserts
		/// the rows of the given data table into those tables.
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="selectedFields"></param>
		public void CreateTablesFromDataTable(System.Data.DataTable dataTable, List<TABLEFIELDSPECIFIER> selectedFields)
		{
			// The tables go into the worker database through its own connection, opened when the
			// worker was made and closed by Delete.
			System.Data.Common.DbConnection conn = _conn; 
			{

			// Create a table for each unique table in selectedFields
			List<string> uniqueTableNames = new List<string>();
			foreach (TABLEFIELDSPECIFIER tableField in selectedFields)
			{
				if (uniqueTableNames.IndexOf(tableField.TableName) < 0)
				{
					uniqueTableNames.Add(tableField.TableName);
				}
			}
			foreach (string tableName in uniqueTableNames)
			{
				string sql = @"CREATE TABLE [" + tableName + "] (";

				string fields = ""; 
				for (int fieldNumber = 0; fieldNumber < selectedFields.Count; fieldNumber++)
				{
					if (selectedFields[fieldNumber].TableName != tableName)
						continue;		// Skip if the field belongs to another table

					// Column positions in dataTable must match positions in selectedFields. The
					// field at index n is read from column n.
					System.Data.DataColumn column = dataTable.Columns[fieldNumber]; 

					if (fields != "")
						fields += ",";

					// String
					if (column.DataType.FullName == typeof(string).FullName)
					{
						fields += string.Format(@"[{0}] TEXT({1}) NULL", selectedFields[fieldNumber].FieldName, 255); 
					}

					// Integer types
					if (column.DataType.FullName == typeof(Int16).FullName 
						|| column.DataType.FullName == typeof(Int32).FullName
						|| column.DataType.FullName == typeof(Int64).FullName
						|| column.DataType.FullName == typeof(byte).FullName
						|| column.DataType.FullName == typeof(bool).FullName)
					{
						fields += string.Format(@"[{0}] LONG NULL", selectedFields[fieldNumber].FieldName); 
					}

					// Float
					if (column.DataType.FullName == typeof(double).FullName || column.DataType.FullName == typeof(float).FullName || column.DataType.FullName == typeof(decimal).FullName)
					{          
						fields += string.Format(@"[{0}] Double NULL", selectedFields[fieldNumber].FieldName); 
					} 

					// Date
					if (column.DataType.FullName == typeof(DateTime).FullName)
					{
						fields += string.Format(@"[{0}] Date NULL", selectedFields[fieldNumber].FieldName); 
					}
				}
				sql += fields + ")"; 

				System.Data.Common.DbCommand cmd = conn.CreateCommand(); 
				cmd.CommandText = sql; 
				cmd.ExecuteNonQuery();
				cmd.Dispose();
			}

			foreach (DataRow dr in dataTable.Rows)
			{
				// For each row:
				// Create insert statement and insert row of data into each table
				foreach (string tableName in uniqueTableNames)
				{
					string insertStatement = "INSERT INTO [" + tableName + "]";
					string values = "";
					string fieldClause = "";

					for (int fieldNumber = 0; fieldNumber < selectedFields.Count; fieldNumber++)
					{
						if (selectedFields[fieldNumber].TableName != tableName)
							continue;		// Skip if the field belongs to another table

						if (fieldClause != "")
							fieldClause += ",";
						fieldClause += "[" + selectedFields[fieldNumber].FieldName + "]"; 

						if (values != "")
							values += ",";
						if (dr[fieldNumber] == DBNull.Value)
						{
							values += "NULL"; 
						}
						else if (dataTable.Columns[fieldNumber].DataType == typeof(DateTime))
						{
							if (this.DBType == "ACCESS")
							{
								values += "#" + ((DateTime)dr[fieldNumber]).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#"; 
							}
							else
							{
								DateTime d = (DateTime)dr[fieldNumber];
								// The month is written as a name, so the date cannot be read with
								// day and month swapped. For example, 3 April 2020 14:05 becomes
								// '03/Apr/2020 14:05:00'.
								values += "'" + d.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "'"; 
							}
						}
						else if (dataTable.Columns[fieldNumber].DataType == typeof(string))
						{
							// Single quotes are doubled so the value stays inside the SQL literal,
							// and NUL characters are removed.
							values += "'" + dr[fieldNumber].ToString().Replace("'", "''").Replace("\0", "") + "'"; 
						}
						else
						{
							values += System.Convert.ToString(dr[fieldNumber], System.Globalization.CultureInfo.InvariantCulture); 
						}
					}

					insertStatement += "(" + fieldClause + ") VALUES(" + values + ")";
					 
					System.Data.Common.DbCommand cmd = conn.CreateCommand(); 
					cmd.CommandText = insertStatement; 
					cmd.ExecuteNonQuery(); 
					cmd.Dispose();
				}

			}
			}

		}

		/// <summary>
		/// The lookup ignores case and returns the first match. A table not in the list throws
		/// rather than producing a bad column name.
		/// </summary>
		private int GetTableIndex(string tableName, List<TABLESPECIFIER> queryTables)
		{
			for (int tableIndex = 0; tableIndex < queryTables.Count;tableIndex++)
			{
				if (queryTables[tableIndex].TableName.ToUpper() == tableName.ToUpper())
					return tableIndex; 
			}
			throw new Exception("Couldn't find table name [" + tableName + "] (GetTableIndex)"); 
		}


		private string GetFieldSQLDefinition(DataColumn col, string nameForColumn)
		{
			string definition = ""; 

			// String
			if (col.DataType == typeof(string))
			{
				if (this.DBType == "ACCESS")
				{
					definition = string.Format(@"[{0}] TEXT({1}) NULL", nameForColumn, 255); 
				}
				else
				{
					// The nvarchar width is the longest non-empty string in the column, e.g. 37
					// for a longest value of 37 characters.
					int maxLength = 0; 
					foreach (DataRow dr in col.Table.Rows)
					{
						string cell = dr[col.ColumnName].ToString(); 
						if ((!string.IsNullOrEmpty(cell)) && (cell.Length > maxLength))
						{
							maxLength = cell.Length; 
						}
					}
					// An all-empty or all-null column would give nvarchar(0), so it falls back to
					// 100.
					if (maxLength == 0)
						maxLength = 100; 
					definition = string.Format(@"[{0}] nvarchar({1}) NULL", nameForColumn, maxLength); 
				}
			}
			else if (col.DataType == typeof(Int16))
			{
				if (this.DBType == "ACCESS")
				{
					definition = string.Format(@"[{0}] LONG NULL", nameForColumn);
				}
				else
				{
					definition = string.Format(@"[{0}] smallint NULL", nameForColumn); 
				}
			}
			else if (col.DataType == typeof(Int32))
			{

				if (this.DBType == "ACCESS")
				{
					definition = string.Format(@"[{0}] LONG NULL", nameForColumn); 
				}
				else
				{
					definition = string.Format(@"[{0}] int NULL", nameForColumn); 
				}
			}
			else if (col.DataType == typeof(Int64))
			{

				if (this.DBType == "ACCESS")
				{
					definition = string.Format(@"[{0}] LONG NULL", nameForColumn);
				}
				else
				{
					definition = string.Format(@"[{0}] bigint NULL", nameForColumn);
				}
			}
			else if (col.DataType == typeof(byte))
			{
				if (this.DBType == "ACCESS")
				{
					definition = string.Format(@"[{0}] LONG NULL", nameForColumn);
				}
				else
				{
					definition = string.Format(@"[{0}] tinyint NULL", nameForColumn); 
				}

			}
			// double floats
			else if ((col.DataType == typeof(double)) || (col.DataType == typeof(float)) || (col.DataType == typeof(decimal))) {
				
				if (this.DBType == "ACCESS")
				{
					definition = string.Format(@"[{0}] Double NULL", nameForColumn); 
				}
				else
				{
					// Every floating or decimal type is stored with 5 decimal places, so extra
					// precision is rounded on insert.
					definition = string.Format(@"[{0}] numeric(30,5) NULL", nameForColumn); 
				}
			}
			// date time
			else if (col.DataType == typeof(DateTime))
			{
				// Date
				if (this.DBType == "ACCESS")
				{
					definition = string.Format(@"[{0}] Date NULL", nameForColumn);
				}
				else
				{
					definition = string.Format(@"[{0}] datetime NULL", nameForColumn); 
				}
			}
			// boolean
			else if (col.DataType == typeof(bool))
			{
				// Booleans are stored as int. The insert paths write 1 for true and 0 for false.
				definition = string.Format(@"[{0}] int NULL", nameForColumn); 

			}
			else
				throw new Exception("Unhandled field type " + col.DataType.ToString()); 

			return definition; 
		}



		private System.Data.DataTable GetWorkerDataTable(string SQL)
		{
			System.Data.Common.DbCommand cmd = _conn.CreateCommand();
			cmd.CommandText = SQL;

			System.Data.DataTable dt = new System.Data.DataTable();
			// AcceptChangesDuringFill is false, so filled rows keep the Added state rather than
			// Unchanged.
			var vistaDataAdapter = new VistaDBDataAdapter((VistaDBCommand)cmd)
			{
				AcceptChangesDuringFill = false,
				FillLoadOption = LoadOption.OverwriteChanges
			};

			// Constraint checking and notifications are suspended while the table is filled, and
			// EndLoadData turns them back on.
			dt.BeginLoadData();
			vistaDataAdapter.Fill(dt);
			dt.EndLoadData();

			vistaDataAdapter.Dispose();
			cmd.Dispose();

		    // Columns are removed one per pass and the scan then restarts, because a
		    // DataColumnCollection cannot be changed while foreach is enumerating it. Every column
		    // whose name starts with "SITempAggregate" is dropped before the table is returned.
		    while (true)
		    {
		        System.Data.DataColumn aggregateColumn = null;
		        foreach (System.Data.DataColumn c in dt.Columns)
		        {
		            if (c.ColumnName.StartsWith("SITempAggregate"))
		            {
		                aggregateColumn = c;
		                break;
		            }
		        }
		        if (aggregateColumn != null)
		            dt.Columns.Remove(aggregateColumn);
		        else
		            break;
		    }

			return dt;
		}
		/// <summary>
		/// Creates a table from the DataTable specified. Useful when we have to bring 
		/// a number of unrelated tables from various databases and create a table in the work database
		/// of all the linked together tables
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="tableName"></param>
		/// <param name="selectedFields"></param>
		/// <param name="queryTables"></param>
		public void CreateTableFromDataTableUsingTableNumberPrefixedNames_OLEDBWAY(System.Data.DataTable dataTable, string
			tableName, List<TABLEFIELDSPECIFIER> selectedFields, List<TABLESPECIFIER> queryTables)
		{
			List<string> indexArray = new List<string>(); 
			System.Data.Common.DbConnection conn = _conn; 

			string createClause = @"CREATE TABLE [" + tableName + "] ("; 

			string fieldClause = ""; 
			for (int fieldNumber = 0; fieldNumber < selectedFields.Count; fieldNumber++)
			{
				System.Data.DataColumn column = dataTable.Columns[fieldNumber]; 
				if (fieldClause != "")
					fieldClause += ",";

				// Each column is named by its table's position in queryTables plus the field name,
				// so the same field name from different tables cannot clash. For example, "Amount"
				// from the second query table becomes "1_Amount".
				string nameForColumn = GetTableIndex(selectedFields[fieldNumber].TableName, queryTables) + "_" 
					+ selectedFields[fieldNumber].FieldName; 
				
				string fieldDef = GetFieldSQLDefinition(column, nameForColumn);
				indexArray.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexArray.Count, tableName, nameForColumn));
				fieldClause +=  fieldDef; 
                 
			}

			createClause += fieldClause + ")"; 


			System.Data.Common.DbCommand cmd = conn.CreateCommand(); 
			cmd.CommandText = createClause; 
			cmd.ExecuteNonQuery();

			int totalRecords = dataTable.Rows.Count; 
			int recordNum = 0; 

			// This sets a CANCEL button available on the progress bar (the code to deal with it is in the query executor)
			if (this.Interactive)
				this.ProgressForm.ShowCancel(); 

			foreach (System.Data.DataRow dr in dataTable.Rows)
			{
				string insert = "INSERT INTO [" + tableName + "] VALUES("; 

				string values = ""; 
				for (int fieldNumber=0; fieldNumber < dataTable.Columns.Count; fieldNumber++)
				{
					if (values != "")
						values += ","; 

					if (dr[fieldNumber] == DBNull.Value)
					{
						values += "NULL";
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(DateTime))
					{
						if (this.DBType == "ACCESS")
						{
							values += "#" + ((DateTime)dr[fieldNumber]).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#"; 
						}
						else
						{
							DateTime d = (DateTime)dr[fieldNumber]; 
							// The month name keeps the date unambiguous whatever the day/month
							// order. For example, 3 April 2020 becomes '03/Apr/2020 00:00:00'.
							values += "'" + d.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "'"; 
						}
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(bool))
					{
						if ((bool)dr[fieldNumber]) 
							values += "1";	// True
						else
							values += "0";	// False
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(string))
					{
						string s = dr[fieldNumber].ToString().Replace("'", "''").Replace("\0", "");
						// This is a fix for a bug in the text type of SQL CE: It will not save strings with more than 4000 characters!?
						if (s.Length > 4000)
						{
							s = s.Substring(0, 4000); 
							// Cutting at 4000 can split an escaped quote pair and leave a lone
							// quote at the end. The steps below park every "''" pair under a
							// token, drop the stray single quotes, turn each pair back into one
							// quote, and then escape again. For example, a cut ending in x'' stays
							// x'', while a cut ending in x' becomes x.
							string AREALLYDIFFICULTTOKENTOFINDINASTRING = "<AREALLYDIFFICULTTOKENTOFINDINASTRING>"; 
							s = s.Replace("''", AREALLYDIFFICULTTOKENTOFINDINASTRING); 
							s = s.Replace("'", ""); 
							s = s.Replace(AREALLYDIFFICULTTOKENTOFINDINASTRING, "'"); 
							s = s.Replace("'", "''");
						}
						values += "'" + s + "'";
					}
					else
					{
						values += System.Convert.ToString(dr[fieldNumber], System.Globalization.CultureInfo.InvariantCulture); 
					}
				}
				insert += values + ")"; 

				cmd.CommandText = insert; 
				cmd.ExecuteNonQuery();

				if (this.Interactive)
				{
					// recordNum is incremented after the report, so the percentage counts the rows
					// finished before this one. For example, with 200 rows the 51st insert reports
					// 25, and the last row reports 99, not 100. With no rows the loop never runs,
					// so there is no division by zero.
					this.ProgressForm.ShowProgress((int)(((float)recordNum / (float)totalRecords)*100));

					if (ProgressForm.Cancelled)
						break; 
				}

				recordNum++;

			}

			try
			{
				// Do this after the data has been populated otherwise a unique index will fail if there are duplicates.
				foreach (string index in indexArray)
				{
					cmd.CommandText = index; 
					cmd.ExecuteNonQuery(); 
				}
			}
			catch{}

			
			if (this.Interactive)
			{
				this.ProgressForm.HideProgress(); 
				this.ProgressForm.HideCancel(); 
			}

		}



		/// <summary>
		/// Create a table 
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="tableName"></param>
		/// <param name="selectedFields"></param>
		/// <param name="queryTables"></param>
		public void CreateTableFromDataTableUsingTableNumberPrefixedNames(System.Data.DataTable dataTable, string
			tableName, List<TABLEFIELDSPECIFIER> selectedFields, List<TABLESPECIFIER> queryTables)
		{
			CreateTableFromDataTableUsingTableNumberPrefixedNames_SQLCEWAY(dataTable, tableName, selectedFields, queryTables);
		}

		public void CreateTableFromDataTableUsingTableNumberPrefixedNames_SQLCEWAY(System.Data.DataTable dataTable, string
			tableName, List<TABLEFIELDSPECIFIER> selectedFields, List<TABLESPECIFIER> queryTables)
		{


			List<string> indexArray = new List<string>(); 

			string createClause = @"CREATE TABLE [" + tableName + "] ("; 

			string fieldClause = ""; 
			for (int fieldNumber = 0; fieldNumber < selectedFields.Count; fieldNumber++)
			{
				System.Data.DataColumn column = dataTable.Columns[fieldNumber]; 
				if (fieldClause != "")
					fieldClause += ",";

				// Column n of dataTable must line up with selectedFields[n]. The prefix is the
				// table's index in queryTables, e.g. "0_CustomerID".
				string nameForColumn = GetTableIndex(selectedFields[fieldNumber].TableName, queryTables) + "_" 
					+ selectedFields[fieldNumber].FieldName; 
				
				string fieldDef = GetFieldSQLDefinition(column, nameForColumn);
				indexArray.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexArray.Count, tableName, nameForColumn));
				fieldClause +=  fieldDef; 
                 
			}

			createClause += fieldClause + ")"; 


			System.Data.Common.DbCommand cmd = _conn.CreateCommand(); 
			cmd.CommandText = createClause; 
			cmd.ExecuteNonQuery();

			int totalRecords = dataTable.Rows.Count; 
			int recordNum = 0; 

			// This sets a CANCEL button available on the progress bar (the code to deal with it is in the query executor)
			if (this.Interactive)
				this.ProgressForm.ShowCancel(); 

			// some bugs (?) in SQL CE make it essential to use parameterised queries to insert records. While it might be possible
			// in SQL CE native to create the insert statement as a string, inserting the string values directly in the query text
			// rather than using parameters, it is far easier to use the parameterised method here. Boolean values for example will not convert
			// directly to an Int form. 
			
			System.Data.DataTable tmpTable = GetWorkerDataTable("select * from [" + tableName + "] where 1 =0");

			string parameters = "";
			int paramNum = 1;
			foreach (var column in tmpTable.Columns)
			{
				if (parameters != "")
					parameters += ","; 
				parameters += "@" + paramNum; 
				paramNum++;
			}

			System.Data.Common.DbTransaction tran = _conn.BeginTransaction(IsolationLevel.ReadCommitted);
			cmd.Transaction = tran;
			// There is no column list, so the parameters bind by table column order. That order
			// was created from dataTable's column order, and the row loop below depends on that.
			cmd.CommandText = "INSERT INTO [" + tableName + "] VALUES(" + parameters + ")";
			paramNum = 1; 
			foreach (System.Data.DataColumn c in tmpTable.Columns)
			{
				System.Data.Common.DbParameter prm = cmd.CreateParameter(); 
				prm.ParameterName = "@" + paramNum; 
				paramNum++; 
				if (c.DataType == typeof(string))
				{
					prm.DbType = DbType.String;
					// The parameter size is the longest string in the column, but never less than
					// 10. For example, values of length 3 and 42 give a size of 42.
					int maxLength = 10;
					foreach (DataRow drLen in dataTable.Rows)
					{
						int lenCol = drLen[c.Ordinal].ToString().Length;
						if (maxLength < lenCol)
							maxLength = lenCol;
					}
					prm.Size = maxLength;
				}
				else if (c.DataType == typeof(DateTime))
				{
					prm.DbType = DbType.DateTime; 
					prm.Size = 20;
				} 
				else if (c.DataType == typeof(Int16))
				{
					prm.DbType = DbType.Int16;
					prm.Size = 2;	
				}
				else if (c.DataType == typeof(Int32))
				{
					prm.DbType = DbType.Int32;
					prm.Size = 4;	
				}
				else if (c.DataType == typeof(Int64))
				{
					prm.DbType = DbType.Int64;
					prm.Size = 8;	
				}
				else if (c.DataType == typeof(float))
				{
					prm.DbType = DbType.Single;
				}
				else if (c.DataType == typeof(double))
				{
					prm.DbType = DbType.Double;
				}
				else if (c.DataType == typeof(decimal))
				{
					prm.DbType = DbType.Decimal;
				}
				else
				{
					prm.DbType = DbType.AnsiString;
					prm.Size = 4000; // because 4000 is max for nvarchar
				}
				prm.Direction = ParameterDirection.Input;
				cmd.Parameters.Add(prm);
			}
			cmd.Prepare();
			foreach (System.Data.DataRow dr in dataTable.Rows)
			{
				// Parameter n is filled from column n of dataTable. This relies on tmpTable having
				// one column per dataTable column, in the same order.
				for (int fieldNumber = 0; fieldNumber < dataTable.Columns.Count; fieldNumber++)
				{
					if (dr[fieldNumber] == DBNull.Value)
					{
						// zero refers to the first parameter etc
						cmd.Parameters[fieldNumber].Value = DBNull.Value;
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(DateTime))
					{
						if (this.DBType == "ACCESS")
						{
							cmd.Parameters[fieldNumber].Value = "#" + dr[fieldNumber].ToString() + "#";
						}
						else
						{
							DateTime d = (DateTime)dr[fieldNumber];
							cmd.Parameters[fieldNumber].Value = d;
						}
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(bool))
					{
						if ((bool)dr[fieldNumber]) // True
						{
							cmd.Parameters[fieldNumber].Value = 1;
						}
						else // False
						{
							cmd.Parameters[fieldNumber].Value = 0;
						}
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(string))
					{
						string s = System.Convert.ToString(dr[fieldNumber]);
						s = s.Replace("\0", "");
						cmd.Parameters[fieldNumber].Value = s;
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(float))
					{
						cmd.Parameters[fieldNumber].Value = (float)dr[fieldNumber]; 
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(double))
					{
						cmd.Parameters[fieldNumber].Value = (double)dr[fieldNumber]; 
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(decimal))
					{
						cmd.Parameters[fieldNumber].Value = (decimal)dr[fieldNumber]; 
					} 
					else
					{
						cmd.Parameters[fieldNumber].Value = dr[fieldNumber];
					}
				}
				cmd.ExecuteNonQuery();

				if (this.Interactive)
				{
					this.ProgressForm.ShowProgress((int)(((float)recordNum / (float)totalRecords) * 100));

					if (ProgressForm.Cancelled)
						break;
				}

				recordNum++;

			}

			try
			{
				// Do this after the data has been populated otherwise a unique index will fail if there are duplicates.
				foreach (string index in indexArray)
				{
					cmd.CommandText = index;
					cmd.ExecuteNonQuery();
				}
			}
			catch
			{ }

            // This commit also runs when the user cancelled, so the rows inserted before the
            // cancel are kept.
            tran.Commit();


			if (this.Interactive)
			{
				this.ProgressForm.HideProgress(); 
				this.ProgressForm.HideCancel(); 
			}
		}


		/// <summary>
		/// Create a table 
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="tableName"></param>
		public void CreateTableFromDataTable_OLEDBWAY(System.Data.DataTable dataTable, string
			tableName)
		{
			string createClause = "";
			string columnNames = ""; 
			List<string> indexArray = new List<string>(); 
			System.Data.Common.DbCommand cmd = _conn.CreateCommand(); 
			createClause = @"CREATE TABLE [" + tableName + "] ("; 

			string fieldClause = ""; 
			foreach (System.Data.DataColumn column in dataTable.Columns)
			{
				if (fieldClause != "")
					fieldClause += ",";
				if (columnNames != "")
					columnNames += ","; 
				columnNames += "[" + column.ColumnName + "]"; 

				// The column keeps its DataTable name unchanged, and its type comes from
				// GetFieldSQLDefinition, which throws on unsupported types.
				string fieldDef = GetFieldSQLDefinition(column, column.ColumnName);

				indexArray.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexArray.Count, tableName, column.ColumnName));
				fieldClause +=  fieldDef; 
			}

			createClause += fieldClause + ")"; 


			cmd.CommandText = createClause; 
			cmd.ExecuteNonQuery();

			int totalRecords = dataTable.Rows.Count; 
			int recordNum = 0; 

			// This sets a CANCEL button available on the progress bar (the code to deal with it is in the query executor)
			if (this.Interactive)
				this.ProgressForm.ShowCancel(); 

			foreach (System.Data.DataRow dr in dataTable.Rows)
			{
				// The explicit column list keeps values matched to columns by name order, not by
				// the table's layout.
				string insert = "INSERT INTO [" + tableName + "](" + columnNames + ") VALUES("; 

				string values = ""; 
				for (int fieldNumber=0; fieldNumber < dataTable.Columns.Count; fieldNumber++)
				{
					if (values != "")
						values += ","; 

					if (dr[fieldNumber] == DBNull.Value)
					{
						values += "NULL";
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(DateTime))
					{
						if (this.DBType == "ACCESS")
						{
							values += "#" + ((DateTime)dr[fieldNumber]).ToString("MM/dd/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "#"; 
						}
						else
						{
							DateTime d = (DateTime)dr[fieldNumber]; 
							values += "'" + d.ToString("dd/MMM/yyyy HH:mm:ss", System.Globalization.CultureInfo.InvariantCulture) + "'"; 
						}
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(bool))
					{
						if ((bool)dr[fieldNumber]) 
							values += "1";	// True
						else
							values += "0";	// False
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(string))
					{
						string s = System.Convert.ToString(dr[fieldNumber]);
						s = s.Replace("\0","");
						// Quotes are doubled so the value stays a valid SQL literal, and NULs are
						// stripped before the value is quoted.
						values += "'" + s.Replace("'", "''").Replace("\0","") + "'";
					}
					else
					{
						values += System.Convert.ToString(dr[fieldNumber], System.Globalization.CultureInfo.InvariantCulture); 
					}

				}

				insert += values + ")"; 

				cmd.CommandText = insert; 
				cmd.ExecuteNonQuery();

				if (this.Interactive)
				{
					this.ProgressForm.ShowProgress((int)(((float)recordNum / (float)totalRecords)*100));

					if (ProgressForm.Cancelled)
						break; 
				}

				recordNum++;

			}

			try
			{
				// Do this after the data has been populated otherwise a unique index will fail if there are duplicates.
				// This used to be done at the created stage, but some inserts failed because of duplicate values.
				foreach (string index in indexArray)
				{
					cmd.CommandText = index; 
					cmd.ExecuteNonQuery(); 
				}
			}
			catch{}
			
			if (this.Interactive)
			{
				this.ProgressForm.HideProgress(); 
				this.ProgressForm.HideCancel(); 
			}
		}



		public void CreateTableFromDataTable(System.Data.DataTable dataTable,
			string tableName)
		{
			CreateTableFromDataTable_SQLCEWAY(dataTable, tableName);
		}
		/// <summary>
		/// Create a table 
		/// </summary>
		/// <param name="dataTable"></param>
		/// <param name="tableName"></param>
		public void CreateTableFromDataTable_SQLCEWAY(System.Data.DataTable dataTable,
			string tableName)
		{
			string createClause = "";
			string columnNames = ""; 
			string parameterNames = ""; 
			List<string> indexArray = new List<string>(); 
			System.Data.Common.DbCommand cmd = _conn.CreateCommand(); 
			createClause = @"CREATE TABLE [" + tableName + "] ("; 

			string fieldClause = "";
		    int i = 0;
			foreach (System.Data.DataColumn column in dataTable.Columns)
			{
			    i++;
				if (fieldClause != "")
					fieldClause += ",";
				if (columnNames != "")
					columnNames += ",";

				if (parameterNames != "")
					parameterNames += ","; 
				parameterNames += "@" + i; 

				columnNames += "[" + column.ColumnName + "]"; 

				string fieldDef = GetFieldSQLDefinition(column, column.ColumnName);

				// One index is queued per column, named idx0, idx1 and so on in column order. They
				// run only after the insert loop.
				indexArray.Add(string.Format("CREATE INDEX idx{0} ON [{1}] ([{2}])", indexArray.Count, tableName, column.ColumnName));
				fieldClause +=  fieldDef; 
			}

			createClause += fieldClause + ")"; 


			cmd.CommandText = createClause; 
			cmd.ExecuteNonQuery();

			int totalRecords = dataTable.Rows.Count; 
			int recordNum = 0; 

			// This sets a CANCEL button available on the progress bar (the code to deal with it is in the query executor)
			if (this.Interactive)
				this.ProgressForm.ShowCancel(); 


			// some bugs (?) in SQL CE make it essential to use parameterised queries to insert records. While it might be possible
			// in SQL CE native to create the insert statement as a string, inserting the string values directly in the query text
			// rather than using parameters, it is far easier to use the parameterised method here. Boolean values for example will not convert
			// directly to an Int form. 
			
			System.Data.DataTable tmpTable = GetWorkerDataTable("select * from [" + tableName + "] where 1 =0");

			System.Data.Common.DbTransaction tran = _conn.BeginTransaction(IsolationLevel.ReadCommitted);

			cmd.Transaction = tran;
			// The parameters @1..@n are numbered in the same order as columnNames, so parameter
			// index fieldNumber matches dataTable column fieldNumber.
			cmd.CommandText = "INSERT INTO [" + tableName + "] (" + columnNames + ") VALUES(" + parameterNames + ")";
			 i = 0; 
			foreach (System.Data.DataColumn c in tmpTable.Columns)
			{
				i++;
				
				System.Data.Common.DbParameter prm = cmd.CreateParameter(); 
				prm.ParameterName = "@" + i; 
				if (c.DataType == typeof(string))
				{
					prm.DbType = DbType.String;
					int maxLength = 10;
					// The size comes from the longest value in the column, with a floor of 10, so
					// the prepared parameter can hold every row.
					foreach (DataRow dr in dataTable.Rows)
					{
						int lenCol = dr[c.ColumnName].ToString().Length;
						if (maxLength < lenCol)
							maxLength = lenCol;
					}
					prm.Size = maxLength;
				}
				else if (c.DataType == typeof(DateTime))
				{
					prm.DbType = DbType.DateTime; 
					prm.Size = 20;
				} 
				else if (c.DataType == typeof(Int16))
				{
					prm.DbType = DbType.Int16;
					prm.Size = 2;
				}
				else if (c.DataType == typeof(Int32))
				{
					prm.DbType = DbType.Int32;
					prm.Size = 4;
				}
				else if (c.DataType == typeof(Int64))
				{
					prm.DbType = DbType.Int64;
					prm.Size = 8;
				}
				else if (c.DataType == typeof(float))
				{
					prm.DbType = DbType.Single;
				}
				else if (c.DataType == typeof(double))
				{
					prm.DbType = DbType.Double;
				}
				else if (c.DataType == typeof(decimal))
				{
					prm.DbType = DbType.Decimal;
				}
				else
				{
					prm.DbType = DbType.AnsiString;
					prm.Size = 4000; // because 4000 is max for nvarchar
				}
				prm.Direction = ParameterDirection.Input;
				cmd.Parameters.Add(prm);
			}
			cmd.Prepare();
			foreach (System.Data.DataRow dr in dataTable.Rows)
			{
				for (int fieldNumber = 0; fieldNumber < dataTable.Columns.Count; fieldNumber++)
				{
					// DBNull is checked first, so the type casts below only ever see non-null
					// values.
					if (dr[fieldNumber] == DBNull.Value)
					{
						// zero refers to the first parameter etc
						cmd.Parameters[fieldNumber].Value = DBNull.Value;
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(DateTime))
					{
						if (this.DBType == "ACCESS")
						{
							cmd.Parameters[fieldNumber].Value = "#" + dr[fieldNumber].ToString() + "#";
						}
						else
						{
							DateTime d = (DateTime)dr[fieldNumber];
							cmd.Parameters[fieldNumber].Value = d;
						}
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(bool))
					{
						if ((bool)dr[fieldNumber]) // True
						{
							cmd.Parameters[fieldNumber].Value = 1;
						}
						else // False
						{
							cmd.Parameters[fieldNumber].Value = 0;
						}
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(string))
					{
						string s = System.Convert.ToString(dr[fieldNumber]);
						s = s.Replace("\0", "");
						cmd.Parameters[fieldNumber].Value = s;
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(float))
					{
						cmd.Parameters[fieldNumber].Value = (float)dr[fieldNumber]; 
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(double))
					{
						cmd.Parameters[fieldNumber].Value = (double)dr[fieldNumber]; 
					}
					else if (dataTable.Columns[fieldNumber].DataType == typeof(decimal))
					{
						cmd.Parameters[fieldNumber].Value = (decimal)dr[fieldNumber]; 
					} 
					else
					{
						cmd.Parameters[fieldNumber].Value = dr[fieldNumber];
					}
				}
				cmd.ExecuteNonQuery();

				if (this.Interactive)
				{
					this.ProgressForm.ShowProgress((int)(((float)recordNum / (float)totalRecords) * 100));

					if (ProgressForm.Cancelled)
						break;
				}

				recordNum++;

			}

			try
			{
				// Do this after the data has been populated otherwise a unique index will fail if there are duplicates.
				// This used to be done at the created stage, but some inserts failed because of duplicate values.
				foreach (string index in indexArray)
				{
					cmd.CommandText = index;
					cmd.ExecuteNonQuery();
				}
			}
			catch
			{ }

            // The commit comes after both the inserts and the index creation. A cancel leaves the
            // rows inserted so far committed.
            tran.Commit();

            if (this.Interactive)
			{
				this.ProgressForm.HideProgress(); 
				this.ProgressForm.HideCancel(); 
			}
		}


		/// <summary>
		/// Executes a SQL query within the workerdatabase, returning a data table object with the data. 
		/// This is used on other Access/Excel databases that do not support SQL deletes.
		/// </summary>
		/// <param name="SQL"></param>
		/// <returns></returns>
		public System.Data.DataTable ExecuteQuery(string SQL)
		{
			// This always returns a new DataTable with any SITempAggregate* columns removed.
			return GetWorkerDataTable(SQL);
		}


		/// <summary>
		/// Executes a SQL statement within the workerdatabase without returning data. 
		/// </summary>
		/// <param name="SQL"></param>
		public void ExecuteNonQuery(string SQL)
		{
			System.Data.Common.DbCommand cmd = _conn.CreateCommand(); 
			cmd.CommandText = SQL; 
			cmd.ExecuteNonQuery(); 


		}

		/// <summary>
		/// Executes a SQL query within the workerdatabase, returning an ado object. 
		/// This is used on other Access/Excel databases that do not support SQL deletes.
		/// </summary>
		/// <param name="SQL"></param>
		/// <returns></returns>
		public object ExecuteADODBQuery(string SQL)
		{

				// The data is read once into a DataTable and copied into a standalone recordset,
				// so the query does not run again when the recordset is changed.
				System.Data.DataTable dt = ExecuteQuery(SQL);

				// convert the datatable to a recordset object (we chose not to use this technique to retrieve the table because
				// an Access recordset object on opening runs the full query, which may not be desireable.
				ADODB.Recordset rs = MakeEmptyRecordsetFromDataTable(dt);
				OpenAndFillRS(rs, dt);

				// The recordset holds its own copy of the values, so the DataTable can be disposed
				// before returning.
				dt.Dispose();

				return rs;
		}

		/// <summary>
		/// Helper function to open an ADODB recordset and fill the resulting recordset with a diatable. Needs to have a datatable
		/// because we don't want to run the query each time, which an ADODB recordset object typically does everytimeajustments are 
		/// made to its fields. 
		/// </summary>
		/// <param name="rsDest"></param>
		/// <param name="dt"></param>
		private void OpenAndFillRS(ADODB.Recordset rsDest, System.Data.DataTable dt)
		{
			// A client-side cursor lets the recordset be opened with no connection or source, as a
			// standalone recordset built from the appended fields.
			rsDest.CursorLocation = ADODB.CursorLocationEnum.adUseClient;

			ADODB.Connection conn = (ADODB.Connection)Convert.ChangeType(null, typeof(ADODB.Connection));

			rsDest.CacheSize = 50000;
			// Fields can only be appended while the recordset is closed, so it is opened only
			// after MakeEmptyRecordsetFromDataTable has built them.
			rsDest.Open(Missing.Value, Missing.Value, ADODB.CursorTypeEnum.adOpenUnspecified, ADODB.LockTypeEnum.adLockOptimistic, 0);

			int fieldCount = rsDest.Fields.Count;
			// Both arrays are indexed by field position. Values are filled by dt column number, so
			// recordset fields must be in the same order as dt columns.
			object[] fieldNames = new object[rsDest.Fields.Count];
			object[] fieldVals = new object[rsDest.Fields.Count];
			int i = 0;
			foreach (ADODB.Field f in rsDest.Fields)
			{
				fieldNames[i] = f.Name;
				i++;
			}

			foreach (DataRow dr in dt.Rows)
			{
				for (int fieldNumber = 0; fieldNumber < dt.Columns.Count; fieldNumber++)
				{
					if (dr[fieldNumber] == DBNull.Value)
					{
						// A DBNull becomes null, which is passed to ADO as an empty value.
						fieldVals[fieldNumber] = null; 
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(DateTime))
					{
						fieldVals[fieldNumber] = (DateTime)dr[fieldNumber];
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(decimal))
					{
						fieldVals[fieldNumber] = (decimal)dr[fieldNumber]; 
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(double))
					{
						fieldVals[fieldNumber] = (double)dr[fieldNumber]; 
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(float))
					{
						fieldVals[fieldNumber] = (float)dr[fieldNumber]; 
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(Int64))
					{
						fieldVals[fieldNumber] = (Int64)dr[fieldNumber]; 
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(Int32))
					{
						fieldVals[fieldNumber] = (Int32)dr[fieldNumber]; 
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(Int16))
					{
						fieldVals[fieldNumber] = (Int16)dr[fieldNumber]; 
					}
					else if (dt.Columns[fieldNumber].DataType == typeof(string))
					{
						fieldVals[fieldNumber] = (string)dr[fieldNumber];
					}
					else
					{
						fieldVals[fieldNumber] = dr[fieldNumber];
					}
				}
				rsDest.AddNew(Missing.Value, Missing.Value);
				// AddNew followed by Update with arrays writes one whole row per call, matching
				// the names to the values by position.
				rsDest.Update(fieldNames, fieldVals);
			}

		}

		/// <summary>
		/// Helper function to create an ADODB recordset with no data, but with all the fields. This is necessary because if we
		/// simply try to adjust the data within the recordset object (while the source data itself has no records), we will recieve
		/// a runtime error. So this returns a recordset object with the corrects field names only.
		/// </summary>
		/// <param name="rsSource"></param>
		/// <returns></returns>
		private Recordset MakeRS(ADODB.Recordset rsSource)
		{
			ADODB.Recordset newRS = null;

			newRS = new ADODB.RecordsetClass();

			foreach (ADODB.Field fldLoopVariable in rsSource.Fields)
			{
				var fld = fldLoopVariable;

				// Remove association codes and an underscore from resulting field name. 
				// ASSOCIATIONS SHOULD HAVE BEEN REMOVED BY NOW
				string fieldName = fld.Name;
				bool fieldCreatedOk = false;
				// This strips a leading numeric prefix from 0_ to 99_, the form built by the
				// TableNumberPrefixed methods, so "12_Amount" becomes "Amount". Once the candidate
				// prefix is longer than the name, no longer prefix can match, so the loop stops.
				// That also keeps Substring in range.
				for (int assocno = 0; assocno < 100; assocno++)
				{
					// if string begins with 99_ for example
					string ss = assocno.ToString() + "_";
					if (ss.Length > fieldName.Length)
						break;
					if (ss == fieldName.Substring(0, ss.Length))
					{
						fieldName = fieldName.Substring(ss.Length);
						// Dont allow duplicate field names!
						try
						{
							newRS.Fields.Append(fieldName, fld.Type, fld.DefinedSize, (ADODB.FieldAttributeEnum)(fld.Attributes & 32), null);
							fieldCreatedOk = true;
							break;
						}
						catch
						{
							// If the stripped name is still taken, this tries the name with 0 to
							// 99 appended, e.g. "Amount" becomes "Amount0", then "Amount1". If all
							// 100 are taken the field is skipped, and the Fields[fieldName] calls
							// below then look up a name that was never appended.
							for (int i = 0; i < 100; i++)
							{
								try
								{
									string newFieldName = fieldName + i.ToString();
									newRS.Fields.Append(newFieldName, fld.Type, fld.DefinedSize, (ADODB.FieldAttributeEnum)(fld.Attributes & 32), null);
									fieldCreatedOk = true;
									fieldName = newFieldName;
									break;
								}
								catch
								{
								}
							}
							break;
						}
					}
				}
				// If a field was not created because there is no Association id at the begining of the table, create it! 
				if (!fieldCreatedOk)
				{
					for (int i = 0; i < 5000; i++)
					{
						try
						{
							newRS.Fields.Append(fieldName, fld.Type, fld.DefinedSize, (ADODB.FieldAttributeEnum)(fld.Attributes & 32), null);
							break;
						}
						catch
						{
							// The suffix builds up rather than replacing the last one. "Amount"
							// becomes "Amount0", then "Amount01", then "Amount012", until Append
							// succeeds or 5000 tries run out.
							fieldName += i.ToString();
						}
					}
				}
				newRS.Fields[fieldName].Precision = fld.Precision;
				newRS.Fields[fieldName].NumericScale = fld.NumericScale;

				// The mask keeps only the may-be-null flag from the source field and clears all
				// other attributes.
				int mask = (int)ADODB.FieldAttributeEnum.adFldMayBeNull;
				newRS.Fields[fieldName].Attributes = fld.Attributes & mask;

			}
			return newRS;
		}

		private Recordset MakeEmptyRecordsetFromDataTable(DataTable inTable)
		{
			ADODB.Recordset newRS = null;

			newRS = new ADODB.RecordsetClass();

			foreach (DataColumn col in inTable.Columns)
			{
				// Remove association codes and an underscore from resulting field name. 
				// ASSOCIATIONS SHOULD HAVE BEEN REMOVED BY NOW
				string fieldName = col.ColumnName;
				bool fieldCreatedOk = false;

				ADODB.DataTypeEnum fieldType = TranslateType(col.DataType); 
				ADODB.FieldAttributeEnum fieldAttributes; 
				// Only the nullable flag carries over from the column. A column that disallows
				// nulls gets no attributes.
				if (col.AllowDBNull)
					fieldAttributes = ADODB.FieldAttributeEnum.adFldIsNullable;
				else
					fieldAttributes = ADODB.FieldAttributeEnum.adFldUnspecified; 

				// This strips a leading "N_" prefix, N from 0 to 99, added when columns were named
				// by query-table index. For example, "1_Amount" becomes "Amount". The length check
				// stops the loop before Substring would run past the end of a short name.
				for (int colno = 0; colno < 100; colno++)
				{
					string columnNo = colno.ToString() + "_";
					if (columnNo.Length > fieldName.Length)
						break;
					if (columnNo == fieldName.Substring(0, columnNo.Length)) 
					{
						fieldName = fieldName.Substring(columnNo.Length);
						// Dont allow duplicate field names!
						try
						{
							// col.MaxLength is -1 for columns with no set limit, and that value is
							// passed to ADO as the defined size.
							newRS.Fields.Append(fieldName, fieldType, col.MaxLength, fieldAttributes, null);
							fieldCreatedOk = true;
							break;
						}
						catch
						{
							// A clash after stripping happens when two source tables share a field
							// name, e.g. "0_Id" and "1_Id". The second one gets a digit suffix, so
							// it becomes "Id0".
							for (int i = 0; i < 100; i++)
							{
								try
								{
									string newFieldName = fieldName + i.ToString();
									newRS.Fields.Append(newFieldName, fieldType, col.MaxLength, fieldAttributes, null);
									fieldCreatedOk = true;
									fieldName = newFieldName;
									break;
								}
								catch
								{
								}
							}
							break;
						}
					}
				}
				// If a field was not created because there is no Association id at the begining of the table, create it! 
				if (!fieldCreatedOk)
				{
					// This handles names with no numeric prefix, and names whose prefix loop never
					// reached Append. On a duplicate name, a digit is appended each retry, so
					// "Total" becomes "Total0" and then "Total01".
					for (int i = 0; i < 5000; i++)
					{
						try
						{
							newRS.Fields.Append(fieldName, fieldType, col.MaxLength, fieldAttributes, null);
							break;
						}
						catch
						{
							fieldName += i.ToString();
						}
					}
				}

			}
			return newRS;
		}

		/// <summary>
		/// This matches on the type's full name. Any type not listed, including String, maps to
		/// adVarChar.
		/// </summary>
		private ADODB.DataTypeEnum TranslateType(Type columnType)
		{
			switch (columnType.UnderlyingSystemType.ToString()) {
				case "System.Boolean":
					return ADODB.DataTypeEnum.adBoolean;
				case "System.Byte":
					return ADODB.DataTypeEnum.adUnsignedTinyInt;
				case "System.Char":
					return ADODB.DataTypeEnum.adChar;
				case "System.DateTime":
					return ADODB.DataTypeEnum.adDate;
				case "System.Decimal":
					// Decimal becomes currency, which ADO stores as fixed point with 4 decimal
					// places, so finer fractions are rounded.
					return ADODB.DataTypeEnum.adCurrency;
				case "System.Double":
					return ADODB.DataTypeEnum.adDouble;
				case "System.Int16":
					return ADODB.DataTypeEnum.adSmallInt;
				case "System.Int32":
					return ADODB.DataTypeEnum.adInteger;
				case "System.Int64":
					return ADODB.DataTypeEnum.adBigInt;
				case "System.SByte":
					return ADODB.DataTypeEnum.adTinyInt;
				case "System.Single":
					return ADODB.DataTypeEnum.adSingle;
				case "System.UInt16":
					return ADODB.DataTypeEnum.adUnsignedSmallInt;
				case "System.UInt32":
					return ADODB.DataTypeEnum.adUnsignedInt;
				case "System.UInt64":
					return ADODB.DataTypeEnum.adUnsignedBigInt;
				case "System.String":
				default:
					return ADODB.DataTypeEnum.adVarChar;
			}
		}

	}
}
