using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Runtime.InteropServices;
using System.Text;
using System.Text.RegularExpressions;
using CrystalDecisions.ReportAppServer.CommonObjectModel;
using CrystalDecisions.ReportAppServer.Controllers;
using CrystalDecisions.ReportAppServer.ClientDoc;
using CrystalDecisions.ReportAppServer.DataDefModel;
using CrystalDecisions.ReportAppServer.ReportDefModel;
using Group = CrystalDecisions.ReportAppServer.DataDefModel.Group;

namespace RenteTo.Reporting
{
    // Convert database tables and fields according to their mappings in the conversion file
    class ReportConnector
    {
        #region Variables

        private bool _isODBC;
        private bool _isSqlServer;
        private DbConnectionStringBuilder _connectionSettings;
        private DbConnectionStringBuilder _crystalConnectionSettings;
        private string _connectionString;
        private string _userId;
        private string _password;

        // ERP parameters from connection string
        private string[] _systemPrefixes;
        private string _systemDatabaseName;
        private string _companyDatabaseName;
        private string _tempDatabaseName;
        private string _sessionId;
        private string _databasePropertyName;

        // Conversion parameters
        private string[] _conversionFilenames;
        private Regex _formulaSearch;
        private Regex _unsupportedFunctions;
        private const string _tempNamePrefix = "CONVWIZTMP";
        private const string _mappingTag = " // MAPTO:";
        private int _tempNameCounter;

        // Store alias translations, key1 = subreport name, key2 = orginal alias, value = new alias
        private Dictionary<string, Dictionary<string, string>> _aliasTranslation;

        // Store saved sort information 
        private Dictionary<string, List<ISCRSort>> _savedSorts;

        // Collection of warning messages
        private List<string> _conversionWarnings;

        // Collection of error messages. This is only used in cases where reports can't be properly converted
        // (e.g., there are sorts/groups/formulas/fields on the report that reference database columns and
        // the report uses columns (such as MSATC_SALESPERSON_NBR) which are no longer accessible in Crystal Reports
        // 2008 or Crystal for Enterprise (Business Objects XI).
        private List<string> _conversionErrors;

        #region Constants

        private class ERPConnectionSetting
        {
            public const string SystemPrefixes = "ERP System Prefixes";
            public const string SystemDatabase = "ERP System Database";
            public const string CompanyDatabase = "ERP Company Database";
            public const string TempDatabase = "ERP Temp Database";
            public const string SessionId = "ERP Session ID";
        }

        // These two formulas are used in AR Mult Remits Col
        const string _printGLDistributionOld = @"formula = FetchStringVar(""PrintGL"")";
        const string _printGLDistributionNew = "Shared GLPrint as String\r\nFormula = GLPrint";

        const string _printGLVariableOld = @"formula = StoreStringVar(""PrintGL"",{@PrintGLDistribution})";
        const string _printGLVariableNew = "Shared PrintGL as String\r\nPrintGL = {@PrintGLDistribution}\r\nFormula = PrintGL";

        #endregion

        #endregion

        // -------------------------------------------------------------------
        #region Constructor

        public ReportConnector(string connectionString)
        {
            if (connectionString == null)
                return;

            // The builder parses the string into keys; ExtractConnectionSetting removes each key
            // it reads, so what stays in _connectionSettings is what the database driver receives.
            _connectionSettings = new DbConnectionStringBuilder();
            _connectionSettings.ConnectionString = connectionString;

            _crystalConnectionSettings = new DbConnectionStringBuilder();


            // Extract ERP custom properties
            string systemPrefixes = ExtractConnectionSetting(ERPConnectionSetting.SystemPrefixes);
            _systemDatabaseName = ExtractConnectionSetting(ERPConnectionSetting.SystemDatabase);
            _companyDatabaseName = ExtractConnectionSetting(ERPConnectionSetting.CompanyDatabase);
            _tempDatabaseName = ExtractConnectionSetting(ERPConnectionSetting.TempDatabase);
            _sessionId = ExtractConnectionSetting(ERPConnectionSetting.SessionId);

            // Any one of the three ERP database settings switches the class into SQL Server mode,
            // where each table is located individually instead of by replacing whole connections.
            _isSqlServer = (_systemDatabaseName != null || _companyDatabaseName != null || _tempDatabaseName != null);

            // If none of the three ERP custom database properties exist, company database will default to empty string
            if (_isSqlServer == false)
                _companyDatabaseName = string.Empty;

            // Prefixes are pipe-separated, e.g. "SY_|GL_" gives two prefixes; a table matching any
            // of them goes to the system database.
            if (systemPrefixes != null)
                _systemPrefixes = systemPrefixes.Split('|');

            // Extract QE_AuthentictionInfo properties
            _userId = ExtractConnectionSetting("UID", "User Id");
            _password = ExtractConnectionSetting("PWD", "Password");


            // Extract properties used for Crystal connection
            string app = ExtractConnectionSetting("Initial Catalog", "Database");
            // Read only so that a "Database DLL" key is removed from the settings; the DLL
            // actually used is chosen from the provider below.
            string dbdll = ExtractConnectionSetting("Database DLL");


            // Determine database property name
            _databasePropertyName = "Database";
            // Without a Provider key the connection is treated as ODBC, is passed as one
            // "Connection String" and uses the ODBC DLL.
            string defaultDBDLL = "crdb_odbc.dll";
            _isODBC = true;

            if (_connectionSettings.ContainsKey("Provider"))
            {
                string provider = _connectionSettings["Provider"].ToString();

                if (provider.Equals("MSDASQL", StringComparison.OrdinalIgnoreCase))
                {
                    // Remove this so it doesn't confuse Crystal Reports (or apparently other .NET applications, such as CreateConversionFile)
                    _connectionSettings.Remove("Provider");
                }
                else
                {
                    // Any provider other than MSDASQL is treated as OLE DB through the ADO DLL,
                    // and its settings are passed as separate logon properties.
                    defaultDBDLL = "crdb_ado.dll";
                    _isODBC = false;

                    // SQLOLEDB names the database "Initial Catalog"; the other OLE DB providers
                    // keep "Database".
                    if (provider.Equals("SQLOLEDB", StringComparison.OrdinalIgnoreCase))
                        _databasePropertyName = "Initial Catalog";
                }
            }

            // Added before the QE_ loop, so a QE_ key named "Database DLL" would throw on a
            // duplicate add instead of overriding it.
            _crystalConnectionSettings.Add("Database DLL", defaultDBDLL);

            // Extract all QE_ (Query Engine) properties
            foreach (KeyValuePair<string, object> item in _connectionSettings)
            {
                // QE_ keys belong to the Crystal query engine and are copied into the connection
                // attributes, not into the driver string.
                if (item.Key.StartsWith("QE_", StringComparison.OrdinalIgnoreCase))
                    _crystalConnectionSettings.Add(item.Key, item.Value);
            }

            // Crystal does not understand the ERP's sqloledb connection properties and will error out when it sees these.
            // The QE_ properties will contain everything it needs to know (and includes the company DB name).
            foreach (KeyValuePair<string, object> item in _crystalConnectionSettings)
                _connectionSettings.Remove(item.Key);

            // Snapshot after every extracted and QE_ key is gone; it is what ODBC tables receive
            // as "Connection String".
            _connectionString = _connectionSettings.ConnectionString;
        }

        /// <summary>
        /// Returns the value of the first listed name present and removes that key; later aliases
        /// in the list are left in place. Returns null when none exist.
        /// </summary>
        private string ExtractConnectionSetting(params string[] propertyNames)
        {
            foreach (string propertyName in propertyNames)
            {
                if (_connectionSettings.ContainsKey(propertyName))
                {
                    object val = _connectionSettings[propertyName];
                    _connectionSettings.Remove(propertyName);
                    return (val != null ? val.ToString() : null);
                }
            }

            return null;
        }

        /// <summary>
        /// Any failure, including a null or non-PropertyBag argument, yields an empty string, so
        /// callers can chain StartsWith/Equals without null checks.
        /// </summary>
        private static string SafeProperty(object properties, string propertyName)
        {
            try
            {
                string value = ((PropertyBag)properties).get_StringValue(propertyName);
                return (value != null ? value : string.Empty);
            }
            catch { }

            return string.Empty;
        }

        #region ConnectionSettingToCrystal

        /// <summary>
        /// Decides whether a table or connection belongs to the ERP data source and therefore needs
        /// redirecting; any test that matches returns true.
        /// </summary>
        private bool IsERPConnection(ConnectionInfo connectionInfo)
        {
            try
            {
                // Inspect connection string for "Driver={MAS 90" keyword
                string connStr = SafeProperty((connectionInfo.Attributes.get_ObjectValue("QE_LogonProperties") as PropertyBag), "Connection String");

                // The trailing space in the driver prefix is part of the match.
                if (connStr.IndexOf("Driver={MAS 90 ", StringComparison.OrdinalIgnoreCase) != -1)       // works for both MAS 90 and MAS 500
                    return true;
            }
            catch { }

            // Inspect connection attributes: 
            // QE_DatabaseName = "MAS_<ERP company DB>" rather than "SY_Data", "SY_Data<X>", or "Lmtab"
            if (SafeProperty(connectionInfo.Attributes, "QE_DatabaseName").StartsWith("MAS_", StringComparison.OrdinalIgnoreCase))
                return true;

            // QE_ServerDescription = "SOTAMAS90" and not SQL Server name: may have been converted and restored into a SQL Server Dev edition,
            // which is the source of the problem this condition addresses
            if (SafeProperty(connectionInfo.Attributes, "QE_ServerDescription").Equals("SOTAMAS90", StringComparison.OrdinalIgnoreCase))
                return true;

            return false;
        }

        /// <summary>
        /// Work tables are recognised only when a session ID or temp database is configured;
        /// otherwise a "Wrk" suffix means nothing special.
        /// </summary>
        private bool IsSessionWorkTable(string tableName)
        {
            if (_sessionId == null && _tempDatabaseName == null)
                return false;
            else
                return tableName.EndsWith("Wrk", StringComparison.OrdinalIgnoreCase);
        }

        /// <summary>
        /// Case-insensitive prefix match; with no prefixes configured no table is a system table.
        /// </summary>
        private bool IsSystemTable(string tableName)
        {
            if (_systemPrefixes != null)
            {
                foreach (string prefix in _systemPrefixes)
                {
                    if (tableName.StartsWith(prefix, StringComparison.OrdinalIgnoreCase))
                        return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Chooses the database for a table and may rename it; tableName is ref because session
        /// work tables become per-session global temp tables.
        /// </summary>
        private ConnectionInfo BuildConnectionInfo(ref string tableName, out string databaseName)
        {
            // Default destination; outside SQL Server mode this is the empty string set in the
            // constructor.
            databaseName = _companyDatabaseName;

            if (_isSqlServer)
            {
                // Session work tables are goverened by ERP temp database setting (if set)
                if (IsSessionWorkTable(tableName))
                {
                    // Both settings are required once a table is classed as a work table; a
                    // half-configured session throws instead of guessing.
                    if (_tempDatabaseName == null)
                        throw new MissingConnectionSettingException(ERPConnectionSetting.TempDatabase);
                    
                    if (_sessionId == null)
                        throw new MissingConnectionSettingException(ERPConnectionSetting.SessionId);
                    
                    databaseName = _tempDatabaseName;
                    // Example: OrderWrk with session 42 becomes ##OrderWrk42 in the temp database.
                    tableName = "##" + tableName + _sessionId;
                }
                // System tables are goverened by ERP system database setting (if set)
                else if (IsSystemTable(tableName))
                {
                    if (_systemDatabaseName == null)
                        throw new MissingConnectionSettingException(ERPConnectionSetting.SystemDatabase);

                    databaseName = _systemDatabaseName;
                }
            }

            // The report relies on the context (QE_Database), so either throw an exception or omit the use of QE_LogonProperties
            if (databaseName == null)
                throw new MissingConnectionSettingException(ERPConnectionSetting.CompanyDatabase);

            // Build table's connection info
            var logonProperties = new PropertyBagClass();

            // In sqloledb connection strings, sestting the Catalog, DSN, and Driver properties after setting
            // the Connection String property to null will delete Connection String since the DbConnectionStringBuilder
            // does not like a null value (it converts to an empty string).
            if (_isODBC)
                logonProperties.Add("Connection String", _connectionString);
            else
            {
                // OLE DB settings go in key by key because Crystal does not read an OLE DB
                // "Connection String" property.
                foreach (KeyValuePair<string, object> item in _connectionSettings)
                    logonProperties.Add(item.Key, item.Value);
            }

            // When no company value is specified for a file-based database, the database DLL will try to find a database called "Database"
            // ("" will also cause this). If we set the value to null, the Connection String property will also disappear.
            if (databaseName != string.Empty)
                logonProperties.Add(_databasePropertyName, databaseName);

            // Attributes carry the QE_ settings plus the nested logon properties, which is the
            // shape Crystal's query engine connection expects.
            var attributes = new PropertyBagClass();
            foreach (KeyValuePair<string, object> item in _crystalConnectionSettings)
                attributes.Add(item.Key, item.Value);
            attributes.Add("QE_LogonProperties", logonProperties);

            // Both of these properties are deleted by CR as well. For some odd reason, the ODBC versions
            // are retained between connection resets but the custom ones aren't.
            if (!attributes.Contains("QE_ServerDescription"))
            {
                // Server description falls back to the whole ODBC string when no Data Source or
                // Server key exists.
                string dataSource = _connectionString;

                if (!_isODBC)
                {
                    if (_connectionSettings.ContainsKey("Data Source"))
                        dataSource = _connectionSettings["Data Source"].ToString();
                    else if (_connectionSettings.ContainsKey("Server"))
                        dataSource = _connectionSettings["Server"].ToString();
                }

                attributes.Add("QE_ServerDescription", dataSource);
            }

            // A QE_DatabaseName already supplied through QE_ settings wins over the per-table
            // database.
            if (!attributes.Contains("QE_DatabaseName"))
                attributes.Add("QE_DatabaseName", databaseName);

            ConnectionInfo connectionInfo = new ConnectionInfoClass();
            connectionInfo.Attributes = attributes;
            connectionInfo.Kind = CrConnectionInfoKindEnum.crConnectionInfoKindCRQE;

            // Credentials are set only when present in the connection string, leaving null for
            // integrated or DSN logons.
            if (_userId != null)
                connectionInfo.UserName = _userId;

            if (_password != null)
                connectionInfo.Password = _password;

            return connectionInfo;
        }

        /// <summary>
        /// Example: table ARCust with company DB ACME gives QualifiedName "ACME.dbo.ARCust"; with
        /// an empty database name the bare table name is used.
        /// </summary>
        private ISCRTable BuildTable(string tableAlias, string tableName)
        {
            string databaseName;
            ConnectionInfo connectionInfo = BuildConnectionInfo(ref tableName, out databaseName);

            var table = new TableClass();
            table.Name = tableName;
            // An empty database name means no qualifier, matching the case where no database
            // property was added to the logon.
            table.QualifiedName = (databaseName == string.Empty ? tableName : databaseName + ".dbo." + tableName);
            table.Alias = tableAlias;
            table.ConnectionInfo = connectionInfo;

            return table;
        }

        /// <summary>
        /// Dictionary.Add throws on a duplicate alias in the same report; callers wrap this in
        /// try/catch so a repeat is silently dropped.
        /// </summary>
        private void AddAliasTranslation(string subreportName, string orginalTableAlias, string newTableAlias)
        {
            if (_aliasTranslation.ContainsKey(subreportName) == false)
                _aliasTranslation.Add(subreportName, new Dictionary<string, string>());

            // Key string.Empty stands for the main report; subreports use their own names.
            _aliasTranslation[subreportName].Add(orginalTableAlias, newTableAlias);
        }

        #endregion

        #endregion

        // -------------------------------------------------------------------
        #region Set table location for all report tables and sub-reports

        // Set table location, where appropriate
        // Commonly changed object model items are constructed separately and injected via calls to SCR object controllers
        private void SetTableLocations(ISCDReportClientDocument report)
        {
            // Main report tables
            for (int i = 0; i < report.DatabaseController.Database.Tables.Count; i++)
            {
                // Tables are read by index each pass because SetTableLocation changes the
                // collection's contents but not its count.
                ISCRTable table = report.DatabaseController.Database.Tables[i];
                ISCRTable newTable = null;

                // A mapped name takes priority; unmapped tables are moved only if they still point
                // at the ERP source.
                string convertedTableName = ConvertTableName(table.Name);

                if (convertedTableName != null)
                {
                    try
                    {
                        string originalAlias = table.Alias;
                        // The alias is renamed to the new table name so formulas written against
                        // the new layout resolve; the old alias is recorded for sorts restored
                        // later.
                        report.DatabaseController.ModifyTableAlias(table, convertedTableName);
                        AddAliasTranslation(string.Empty, originalAlias, convertedTableName);
                    }
                    catch { }

                    // Alias and name are both the mapped name, so the mapping must happen before
                    // field lookups that rely on the alias.
                    newTable = BuildTable(convertedTableName, convertedTableName);
                }
                else if (IsERPConnection(table.ConnectionInfo))
                {
                    newTable = BuildTable(table.Alias, table.Name);
                }

                if (newTable != null)
                    report.DatabaseController.SetTableLocation(table, newTable);
            }

            // Embedded report tables
            foreach (string subreportName in report.SubreportController.GetSubreportNames())
            {
                // Same steps as for the main report, with the subreport name as the
                // alias-translation key.
                SubreportClientDocument subreport = report.SubreportController.GetSubreport(subreportName);

                for (int i = 0; i < subreport.DatabaseController.Database.Tables.Count; i++)
                {
                    ISCRTable table = subreport.DatabaseController.Database.Tables[i];
                    ISCRTable newTable = null;

                    string convertedTableName = ConvertTableName(table.Name);

                    if (convertedTableName != null)
                    {
                        try
                        {
                            string originalAlias = table.Alias;
                            subreport.DatabaseController.ModifyTableAlias(table, convertedTableName);
                            AddAliasTranslation(subreportName, originalAlias, convertedTableName);
                        }
                        catch { }

                        newTable = BuildTable(convertedTableName, convertedTableName);
                    }
                    else if (IsERPConnection(table.ConnectionInfo))
                    {
                        newTable = BuildTable(table.Alias, table.Name);
                    }

                    if (newTable != null)
                        subreport.DatabaseController.SetTableLocation(table, newTable);
                }
            }
        }

        #endregion

        #region Convert date-only fields to date format

        /// <summary>
        /// Only SQL Server mode collects these; returns null when nothing is date-only so callers
        /// can skip the restore step.
        /// </summary>
        private Dictionary<string, List<string>> GetDateOnlyFieldObjectNames(ISCDReportClientDocument report)
        {
            if (_isSqlServer == false)
                return null;

            // key = (string.Empty for main report, subreport name) for the report containing the fields, value = one or more report field names
            var dateOnlyFieldObjectNames = new Dictionary<string, List<string>>();

            var objectNames = new List<string>();

            foreach (FieldObject fieldObject in report.ReportDefController.ReportObjectController.GetReportObjectsByKind(CrReportObjectKindEnum.crReportObjectKindField))
            {
                if (fieldObject.FieldValueType == CrFieldValueTypeEnum.crFieldValueTypeDateField)
                    objectNames.Add(fieldObject.Name);
            }

            // The main report entry is always present, even empty, because SetDateOnlyFormat reads
            // it without checking.
            dateOnlyFieldObjectNames.Add(string.Empty, objectNames);

            foreach (string subreportName in report.SubreportController.GetSubreportNames())
            {
                objectNames = new List<string>();

                foreach (FieldObject fieldObject in report.SubreportController.GetSubreport(subreportName).ReportDefController.ReportObjectController.GetReportObjectsByKind(CrReportObjectKindEnum.crReportObjectKindField))
                {
                    if (fieldObject.FieldValueType == CrFieldValueTypeEnum.crFieldValueTypeDateField)
                        objectNames.Add(fieldObject.Name);
                }

                // Subreports without date fields are left out to keep the map small.
                if (objectNames.Count > 0)
                    dateOnlyFieldObjectNames.Add(subreportName, objectNames);
            }

            // if no date only fields were found, disregard
            if (dateOnlyFieldObjectNames.Count == 1 && dateOnlyFieldObjectNames[string.Empty].Count == 0)
                dateOnlyFieldObjectNames = null;

            return dateOnlyFieldObjectNames;
        }

        /// <summary>
        /// Modifies the map: the main report entry is removed after use, so the same map cannot be
        /// passed in twice.
        /// </summary>
        private void SetDateOnlyFormat(ISCDReportClientDocument report, Dictionary<string, List<string>> dateOnlyFieldObjectNames)
        {
            foreach (string objectName in dateOnlyFieldObjectNames[string.Empty])
            {
                var origObject = report.ReportDefController.ReportDefinition.FindObjectByName(objectName) as FieldObject;
                // Only fields that turned into date-time are changed; ones that stayed date fields
                // are left alone.
                if (origObject != null && origObject.FieldValueType == CrFieldValueTypeEnum.crFieldValueTypeDateTimeField)		// no longer date-only
                {
                    // Crystal requires modifying through a clone swapped in by Modify; changing
                    // the original in place has no effect.
                    var newObject = origObject.Clone(true) as FieldObject;
                    newObject.FieldFormat.DateTimeFormat.DateTimeOrder = CrDateTimeOrderEnum.crDateTimeOrderDateOnly;

                    report.ReportDefController.ReportObjectController.Modify(origObject, newObject);
                }
            }

            dateOnlyFieldObjectNames.Remove(string.Empty);

            foreach (var item in dateOnlyFieldObjectNames)
            {
                string subreportName = item.Key;
                SubreportClientDocument subreport = report.SubreportController.GetSubreport(subreportName);

                foreach (string objectName in item.Value)
                {
                    var origObject = subreport.ReportDefController.ReportDefinition.FindObjectByName(objectName) as FieldObject;
                    if (origObject != null && origObject.FieldValueType == CrFieldValueTypeEnum.crFieldValueTypeDateTimeField)		// no longer date-only
                    {
                        var newObject = origObject.Clone(true) as FieldObject;
                        newObject.FieldFormat.DateTimeFormat.DateTimeOrder = CrDateTimeOrderEnum.crDateTimeOrderDateOnly;

                        subreport.ReportDefController.ReportObjectController.Modify(origObject, newObject);
                    }
                }
            }
        }

        #endregion

        #region Set report connection

        public void SetReportConnection(ISCDReportClientDocument report)
        {
            // Clears any mapping files so ConvertTableName returns null and tables keep their
            // names during a plain reconnect.
            _conversionFilenames = null;

            ConnectionInfos connectionInfos;

            // Get list of date-only field objects: Crystal may turn date-only fields into date-time
            // once the connection is changed
            Dictionary<string, List<string>> dateOnlyFieldObjectNames = GetDateOnlyFieldObjectNames(report);

            // Without SQL Server database names, all ERP connections can be replaced at once
            if (_isSqlServer == false)
            {
                // All tables reference the same database, so build a single connection
                string tableName = string.Empty;
                // An empty table name never matches a work-table or system-table rule, so this
                // yields the company database connection.
                string databaseName;
                ConnectionInfo connectionInfo = BuildConnectionInfo(ref tableName, out databaseName);

                // Replacing whole connections covers every table and subreport that shares them in
                // one call.
                connectionInfos = report.DatabaseController.GetConnectionInfos(null);
                for (int i = 0; i < connectionInfos.Count; i++)
                {
                    if (IsERPConnection(connectionInfos[i]))
                        report.DatabaseController.ReplaceConnection(connectionInfos[i], connectionInfo, null, 0);
                }
            }
            else
                SetTableLocations(report);

            // Logon is only attempted when both user and password exist.
            if (_userId != null && _password != null)
            {
                // Log on with explicit credentials
                connectionInfos = report.DatabaseController.GetConnectionInfos(null);
                for (int i = 0; i < connectionInfos.Count; i++)
                {
                    if (IsERPConnection(connectionInfos[i]))
                    {
                        string serverDescription = SafeProperty(connectionInfos[i].Attributes, "QE_ServerDescription");
                        string databaseName = SafeProperty(connectionInfos[i].Attributes, "QE_DatabaseName");

                        report.DatabaseController.LogonEx(serverDescription, databaseName, _userId, _password);
                    }
                }
            }

            if (dateOnlyFieldObjectNames != null)
            {
                // Update fields in memory (QE_ServerDescription will probably be "(Unknown)" or something else random)
                report.VerifyDatabase();

                SetDateOnlyFormat(report, dateOnlyFieldObjectNames);
            }
        }

        public void AddTable(ISCDReportClientDocument report, string tableName)
        {
            // Colons are not kept in the alias; e.g. "GL:Acct" gets alias "GL_Acct" while keeping
            // its real name.
            ISCRTable table = BuildTable(tableName.Replace(':', '_'), tableName);

            report.DatabaseController.AddTable(table, Type.Missing);
        }

        #endregion

        #region Database objects conversion

        [DllImport("kernel32.dll", CharSet = CharSet.Auto, EntryPoint = "GetPrivateProfileString")]
        static extern uint GetPrivateProfileStringWin32(string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, uint nSize, string lpFileName);

        static uint GetPrivateProfileString(string lpAppName, string lpKeyName, string lpDefault, StringBuilder lpReturnedString, uint nSize, string lpFileName) =>
            Win32.OnWindows ? GetPrivateProfileStringWin32(lpAppName, lpKeyName, lpDefault, lpReturnedString, nSize, lpFileName)
                : (uint)Win32.GetPrivateProfileString(lpAppName, lpKeyName, lpDefault, lpReturnedString, (int)nSize, lpFileName);

        /// <summary>
        /// Files are tried in order and the first non-blank value wins, so earlier files override
        /// later ones. Values are limited to 255 characters.
        /// </summary>
        private string ReadConversionFile(string section, string key)
        {
            foreach (string _conversionFilename in _conversionFilenames)
            {
                // Read from the .ini file and return the corresponding string
                StringBuilder buffer = new StringBuilder(256);
                GetPrivateProfileString(section, key, "", buffer, (uint)buffer.Capacity, _conversionFilename);

                string val = buffer.ToString().Trim();

                if (val.Length > 0)
                    return val;
            }

            return string.Empty;
        }

        private string ConvertTableName(string tableName)
        {
            if (_conversionFilenames == null)
                return null;

            // Section "Tables" maps old table name to new table name.
            string convTableName = ReadConversionFile("Tables", tableName).Trim();

            // A mapping to the same name is treated as no mapping, so no alias change or
            // relocation happens.
            if (convTableName.Equals(tableName, StringComparison.OrdinalIgnoreCase))		// do not apply if exactly the same
                return null;

            if (convTableName.Length > 0)
                return convTableName;

            return null;
        }

        /// <summary>
        /// Field mappings are keyed by the new table name as the section, e.g. [NewTable]
        /// OldField=NewField.
        /// </summary>
        private string ConvertFieldName(DataDefController dataDefController, string tableAlias, string fieldName)
        {
            if (_conversionFilenames == null)
                return null;

            string tableName = tableAlias;

            // Get the DBTableName mapping from its table alias
            ISCRTable table = dataDefController.Database.Tables.FindTableByAlias(tableAlias);
            // An alias not found in the report is used directly as the table name.
            if (table != null)
                tableName = table.Name;

            // If there is a table name mapping, change the table name
            string convTableName = ConvertTableName(tableName);
            if (convTableName != null)
                tableName = convTableName;

            // Get the ColumnName mapping from its table name and column name combination
            string convFieldName = ReadConversionFile(tableName, fieldName);

            if (convFieldName.Length > 0)
                return convFieldName;

            return null;
        }

        /// <summary>
        /// Returns null when nothing changed, so callers can tell "no mapping" from a rewritten
        /// formula.
        /// </summary>
        private string ConvertFormulaText(DataDefController dataDefController, string formulaText, string objectName)
        {
            if (formulaText == null)
                return null;

            string formulaTextVersion2 = null;

            foreach (Match match in _formulaSearch.Matches(formulaText))
            {
                // Matches must be one {Alias.Field} token; anything else is logged as a warning
                // and left unchanged.
                if (match.Value.StartsWith("{") == false || match.Value.EndsWith("}") == false || match.Value.LastIndexOf('{') != 0 || match.Value.IndexOf('}') != (match.Value.Length - 1))
                    _conversionWarnings.Add(string.Format("Could not parse formula/field {0}. Database field parsed as '{1}'", objectName, match.Value));
                else
                {
                    string[] parts = match.Value.Trim('{', '}').Split('.');

                    string newFieldName = ConvertFieldName(dataDefController, parts[0].Trim(), parts[1].Trim());
                    if (newFieldName != null)
                    {
                        // Replace changes every occurrence of the token, so later matches of the
                        // same token find nothing left to change.
                        formulaTextVersion2 = formulaText.Replace(match.Value, "{" + parts[0] + "." + newFieldName + "}");
                        formulaText = formulaTextVersion2;
                    }
                }
            }

            return formulaTextVersion2;
        }

        // Handle replacement of potentially problematic field references in record selection formulas, sorts/groups and 
        // formulas using known "string for string" substitutions when we don't know how the field is used.
        private ISCRField ConvertViaTempFormula(DataDefController dataDefController, ISCRField field)
        {
            var paramField = field as ISCRDBField;
            if (paramField == null)
                return null;

            string newFieldName = ConvertFieldName(dataDefController, paramField.TableAlias, paramField.Name);
            if (newFieldName == null)
                return null;

            // A borrowed field is needed so the formula compiles; a report with no tables or
            // fields cannot use this route.
            if (dataDefController.Database.Tables.Count == 0)
                throw new Exception("Report does not contain any tables.");

            ISCRTable table = dataDefController.Database.Tables[0];
            if (table.DataFields.Count == 0)
                throw new Exception("First table of report does not contain any data fields.");

            ISCRField tableField = table.DataFields[0];

            var formula = new FormulaFieldClass();
            // Counter makes names unique across main report and subreports for the life of this
            // instance.
            formula.Name = _tempNamePrefix + (_tempNameCounter++);
            // Example: "{ARCust.CustNo} // MAPTO:CustomerNo"; the tag sits in a Crystal comment so
            // the formula still compiles.
            formula.Text = tableField.FormulaForm + _mappingTag + newFieldName;		// store actual field name for post-verify conversion
            formula.Syntax = CrFormulaSyntaxEnum.crFormulaSyntaxCrystal;
            dataDefController.FormulaFieldController.Add(formula);

            return dataDefController.DataDefinition.FormulaFields.FindField(formula.Name, CrFieldDisplayNameTypeEnum.crFieldDisplayNameFormula, CeLocale.ceLocaleUserDefault);
        }

        private ISCRField ResolveTempFormula(DataDefController dataDefController, ISCRField field)
        {
            var formula = field as FormulaField;
            if (formula == null)
                return null;

            if (formula.Name.StartsWith(_tempNamePrefix) == false)
                return null;

            int index = formula.Text.IndexOf(_mappingTag);
            if (index == -1)
                return null;

            // The table alias comes from the borrowed field in the formula, combined with the
            // mapped field name after the tag.
            Match match = _formulaSearch.Match(formula.Text);
            if (match == null)
                return null;

            string newFieldFormula = formula.Text.Substring(index + _mappingTag.Length);

            string[] parts = match.Value.Trim('{', '}').Split('.');

            string formulaForm = "{" + parts[0] + "." + newFieldFormula + "}";
            // Throws when the mapped field does not exist after verify; the caller turns that into
            // a group conversion error.
            ISCRField newField = dataDefController.FindFieldByFormulaForm(formulaForm);
            if (newField == null)
                throw new Exception(string.Format("Could not find field '{0}'.", newFieldFormula));

            return newField;
        }

        /// <summary>
        /// Non-database fields are returned unchanged; database fields get their alias translated
        /// and field name mapped.
        /// </summary>
        private ISCRField ResolvePostVerifyDatabaseField(DataDefController dataDefController, ISCRField field, string subreport)
        {
            // Fields can be formulas/parameters, which should be exempt from conversion; if DB field, change alias/field name (if required)
            var paramField = field as ISCRDBField;

            if (paramField == null)
                return field;

            // Convert original table alias into new table alias
            try
            {
                // A missing subreport or alias key throws and is caught, meaning the alias did not
                // change.
                string newTableAlias = _aliasTranslation[subreport][paramField.TableAlias];

                if (newTableAlias != null)
                    paramField.TableAlias = newTableAlias;
            }
            catch { }

            // Convert field, if needed
            string newFieldName = ConvertFieldName(dataDefController, paramField.TableAlias, paramField.Name);
            if (newFieldName != null)
                paramField.Name = newFieldName;

            return paramField;
        }

        // Prepare report for database migration, from array of subreport objects
        private void PreVerifyDatabaseConversion(DataDefController dataDefController, string subreport)
        {
            // When copying ISCRFields, we have to be careful because any internal references to array element 0 will not resolve ([field error])
            // if assigned to any of elements 1..N (e.g., sorts, grouping conditions) and the client document verify database is called. For that
            // reason, we have to postpone copying these fields back to their respective arrays until the verify DB call is executed.
            var _savedSorts = new List<ISCRSort>();

            for (int i = 0; i < dataDefController.DataDefinition.Sorts.Count; i++)
            {
                ISCRSort sort = dataDefController.DataDefinition.Sorts[i].Clone(true) as ISCRSort;
                _savedSorts.Add(sort);
            }

            // One entry per report; Add throws if the same subreport name is prepared twice in one
            // conversion.
            this._savedSorts.Add(subreport, _savedSorts);

            // Handle group conditions
            for (int i = 0; i < dataDefController.DataDefinition.Groups.Count; i++)
            {
                Group group = dataDefController.DataDefinition.Groups[i];
                // Groups whose field has no mapping are skipped and keep their original condition.
                ISCRField groupField = (ISCRField)group.ConditionField;

                try
                {
                    // Crystal Reports throws an internal error in PreVerifyDatabaseConversion where replacing fields in sort and group expressions,
                    // which is annoying but ignorable. Using temporary formulas solves this issue.
                    ISCRField tempField = ConvertViaTempFormula(dataDefController, groupField);

                    if (tempField == null)
                        continue;

                    var newGroup = group.Clone(true) as Group;
                    newGroup.ConditionField = tempField;

                    dataDefController.GroupController.Modify(group, newGroup);
                }
                catch (Exception ex)
                {
                    throw new Exception(string.Format("Could not convert group '{0}': {1}", groupField.FormulaForm, ex.GetBaseException().Message));
                }
            }

            // Handle formula expressions
            for (int i = 0; i < dataDefController.DataDefinition.FormulaFields.Count; i++)
            {
                var origFormula = dataDefController.DataDefinition.FormulaFields[i] as FormulaField;

                // Formulas are checked in order: known text swaps, then unsupported functions,
                // then generic field mapping.
                if (origFormula.Text != null) 
                {
                    string formulaTextVersion2 = null;

                    // Handle problematic/non-database replacements ("GLPrint" workaround for AR Mult Remits Col)
                    if (origFormula.Syntax == CrFormulaSyntaxEnum.crFormulaSyntaxBasic)
                    {
                        // Only an exact, case-insensitive match of both name and text is
                        // rewritten; edited variants go through the generic path.
                        if (string.Compare(origFormula.Name, "PrintGLDistribution", StringComparison.OrdinalIgnoreCase) == 0 &&
                            string.Compare(origFormula.Text, _printGLDistributionOld, StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            formulaTextVersion2 = _printGLDistributionNew;
                        }
                        else if (string.Compare(origFormula.Name, "PrintGLVariable", StringComparison.OrdinalIgnoreCase) == 0 &&
                                 string.Compare(origFormula.Text, _printGLVariableOld, StringComparison.OrdinalIgnoreCase) == 0)
                        {
                            formulaTextVersion2 = _printGLVariableNew;
                        }
                    }

                    // Stop report from converting (unsupported/unknown function usage)
                    if (_unsupportedFunctions != null && formulaTextVersion2 == null)
                    {
                        MatchCollection matches = _unsupportedFunctions.Matches(origFormula.Text);
                        if (matches.Count > 0)
                        {
                            StringBuilder functionNames = new StringBuilder();

                            foreach (Match match in matches)
                                functionNames.AppendFormat("{0}, ", match.Value.Trim(' ', '('));

                            // Drops the trailing ", " from the last function name.
                            functionNames.Length -= 2;

                            _conversionErrors.Add(string.Format("Formula '{0}' {1}uses the following unsupported functions: {2}",
                                origFormula.Name, (subreport != string.Empty ? string.Format("in subreport '{0}' ", subreport) : ""), functionNames));

                            // The formula is left unconverted; the error stops the report at the
                            // end of ConvertReport, after the other steps have run.
                            continue;
                        }
                    }

                    // Convert if this is a generic formula
                    if (formulaTextVersion2 == null)
                        formulaTextVersion2 = ConvertFormulaText(dataDefController, origFormula.Text, origFormula.Name);

                    if (formulaTextVersion2 != null)
                    {
                        var newFormula = origFormula.Clone(true) as FormulaField;
                        newFormula.Text = formulaTextVersion2;

                        try
                        {
                            dataDefController.FormulaFieldController.Modify(origFormula, newFormula);
                        }
                        catch (Exception ex)
                        {
                            // A failed formula modify is only a warning; the report continues.
                            _conversionWarnings.Add(ex.Message);
                        }
                    }
                }
            }
        }

        // Complete report database migration after the verify database call
        private void PostVerifyDatabaseConversion(DataDefController dataDefController, string subreport)
        {
            // A list of temporary formulas that have been resolved and are no longer required
            var _tempFormulaNames = new List<string>();

            // Fix group conditions, where the grouping field could not be modified
            // before a verify database call. The temporary formula created before
            // is replaced by the converted database field.
            for (int i = 0; i < dataDefController.DataDefinition.Groups.Count; i++)
            {
                Group group = dataDefController.DataDefinition.Groups[i];
                ISCRField groupField = group.ConditionField;

                try
                {
                    // Only groups holding one of our temp formulas resolve; other groups are
                    // skipped.
                    ISCRField newField = ResolveTempFormula(dataDefController, groupField);
                    if (newField == null)
                        continue;

                    var newGroup = group.Clone(true) as Group;
                    newGroup.ConditionField = newField;

                    dataDefController.GroupController.Modify(group, newGroup);

                    // Remove temporary formulas created in pre-verify process
                    _tempFormulaNames.Add(groupField.FormulaForm);
                }
                catch (Exception ex)
                {
                    // Fail if a field reference, group, or sort could not be converted
                    throw new Exception(string.Format("Could not convert group '{0}': {1}", groupField.FormulaForm, ex.GetBaseException().Message));
                }
            }

            // Throws KeyNotFoundException if PreVerifyDatabaseConversion was not run for this
            // report.
            List<ISCRSort> _savedSorts = this._savedSorts[subreport];

            // Restore saved sorts that were not kept by the verify database call
            for (int i = 0; i < _savedSorts.Count; i++)
            {
                ISCRSort origSort = _savedSorts[i];

                // Retrieve the sort currently at the same position
                ISCRSort newSort = null;

                try
                {
                    // Verify can shorten the sort list, so a missing index is treated as "no sort
                    // here".
                    newSort = dataDefController.DataDefinition.Sorts[i];
                }
                catch { }

                try
                {
                    ISCRField field = ResolvePostVerifyDatabaseField(dataDefController, origSort.SortField, subreport);

                    // Sort is already present
                    if (newSort != null && newSort.SortField.FormulaForm == field.FormulaForm)
                        continue;

                    if (field == null)
                        throw new Exception("Could not resolve field.");

                    ISCRSort modSort = origSort.Clone(true) as ISCRSort;
                    modSort.SortField = field;

                    // Inserted at the original index so sort order is kept.
                    dataDefController.SortController.Add(i, modSort);
                }
                catch (Exception ex)
                {
                    // Fail if a field reference, group, or sort could not be converted
                    throw new Exception(string.Format("Could not convert sort '{0}': {1}", origSort.SortField.FormulaForm, ex.GetBaseException().Message));
                }
            }

            // Remove temporary formulas created in pre-verify process
            foreach (string formulaForm in _tempFormulaNames)
            {
                ISCRField field = dataDefController.FindFieldByFormulaForm(formulaForm);
                dataDefController.FormulaFieldController.Remove(field);
            }
        }

        /// <summary>
        /// Keys are case-insensitive; duplicate object names would throw on Add.
        /// </summary>
        private Dictionary<string, ISCRReportObject> GetReportObjects(ISCRReportDefController2 reportDefController)
        {
            var objects = new Dictionary<string, ISCRReportObject>(StringComparer.OrdinalIgnoreCase);

            foreach (ISCRReportObject reportObject in reportDefController.ReportObjectController.GetAllReportObjects())
                objects.Add(reportObject.Name, reportObject);

            return objects;
        }

        private void ConvertUnmappedReportObjects(DataDefController dataDefController, ISCRReportDefController2 reportDefController, Dictionary<string, ISCRReportObject> reportObjects)
        {
            // Keep only the report objects that were dropped from the report
            foreach (ISCRReportObject reportObject in reportDefController.ReportObjectController.GetAllReportObjects())
                reportObjects.Remove(reportObject.Name);

            // Field objects must be added before field heading objects. Because the other object types are also added
            // to the end of the report's object collection, there should not be an advantage to adding and sorting based
            // on the kind property. One should only expect to find duplicate field objects in the dictionary when
            // their old data source is the same (e.g., converted duplicate group columns).
            foreach (var item in reportObjects)
            {
                var fieldObject = item.Value as FieldObject;

                if (fieldObject != null)
                {
                    try
                    {
                        string newData = ConvertFormulaText(dataDefController, fieldObject.DataSourceName, fieldObject.Name);

                        if (newData != null)
                            fieldObject.DataSourceName = newData;
                        else
                        {
                            // An unmapped field is left off the report and only reported as a
                            // warning.
                            _conversionWarnings.Add(string.Format("No mapping exists for {0}. Field removed from report.", fieldObject.DataSourceName));
                            continue;
                        }

                        // If the section could not be found, throw an exception (internal error)
                        Section section = reportDefController.ReportDefinition.FindSectionByName(fieldObject.SectionName);
                        if (section == null)
                            throw new Exception(string.Format("Could not find section '{0}'.", fieldObject.SectionName));

                        // Append field object to specified section
                        reportDefController.ReportObjectController.Add(fieldObject, section, -1);
                    }
                    catch (Exception ex)
                    {
                        throw new Exception(string.Format("Could not add field object '{0}': {1}", fieldObject.DataSourceName, ex.GetBaseException().Message));
                    }
                }
            }

            // Particularly field heading objects, which will not convert properly if field object with DataSourceName {Table.Field} and sectioned associated is not mapped
            foreach (var item in reportObjects)
            {
                var reportObject = item.Value;

                if (reportObject is FieldObject == false)
                {
                    // Append field heading object to specified section
                    try
                    {
                        // If the section could not be found, throw an exception (internal error)
                        Section section = reportDefController.ReportDefinition.FindSectionByName(reportObject.SectionName);
                        if (section == null)
                            throw new Exception(string.Format("Could not find section '{0}'.", reportObject.SectionName));

                        reportDefController.ReportObjectController.Add(reportObject, section, -1);
                    }
                    catch (Exception ex)
                    {
                        // Heading objects that fail are skipped quietly; any other kind failing
                        // stops the conversion.
                        if (reportObject is FieldHeadingObject == false)
                            throw new Exception(string.Format("Could not add {0} '{1}': {2}", reportObject.Kind.ToString(), reportObject.Name, ex.GetBaseException().Message));
                    }
                }
            }
        }

        // Older reports use bold or italic Microsoft Sans Serif, which is replaced by Arial. With checkOnly set,
        // only report whether a change is needed; report objects must be cloned before their font can be changed.
        private bool ConvertFont(object reportObject, bool checkOnly)
        {
            bool modified = false;

            // Report text objects have paragraphs which have paragraph elements
            var textObject = reportObject as ISCRTextObject;
            if (textObject != null)
            {
                for (int i = 0; i < textObject.Paragraphs.Count; i++)
                {
                    Paragraph paragraph = textObject.Paragraphs[i];

                    // Paragraph font needs conversion
                    if (ConvertFont(paragraph, checkOnly))
                    {
                        if (checkOnly)
                            return true;
                        else
                            modified = true;
                    }

                    for (int j = 0; j < paragraph.ParagraphElements.Count; j++)
                    {
                        ISCRParagraphElement element = paragraph.ParagraphElements[j];

                        // Paragraph element font needs conversion
                        if (ConvertFont(element, checkOnly))
                        {
                            if (checkOnly)
                                return true;
                            else
                                modified = true;
                        }
                    }
                }
            }


            // Report objects have global font color information, which includes the object's font and a color value
            FontColor fontColor = null;

            // Not every object type exposes FontColor, so read it via reflection
            try
            {
                // Objects without a FontColor property throw, which is caught and treated as "no
                // font to change".
                fontColor = reportObject.GetType().InvokeMember("FontColor", System.Reflection.BindingFlags.GetProperty, null, reportObject, null) as FontColor;
            }
            catch { }

            // Only bold or italic Microsoft Sans Serif is replaced; regular weight is left alone.
            if (fontColor != null && fontColor.Font != null && 
                (fontColor.Font.Bold || fontColor.Font.Italic) && fontColor.Font.Name != null && string.Compare(fontColor.Font.Name, "Microsoft Sans Serif", true) == 0)
            {
                if (checkOnly)
                    return true;

                fontColor.Font.Name = "Arial";
                modified = true;
            }

            return modified;
        }

        private void ConvertFonts(ISCRReportDefController2 reportDefController)
        {
            // Names are collected first because objects cannot be modified while the collection is
            // being enumerated.
            var originalObjects = new List<string>();

            // First pass, find the report objects whose font needs conversion
            foreach (ISCRReportObject reportObject in reportDefController.ReportObjectController.GetAllReportObjects())
            {
                if (ConvertFont(reportObject, true))
                    originalObjects.Add(reportObject.Name);
            }

            // Second pass, clone and change those report objects
            foreach (string objectName in originalObjects)
            {
                ISCRReportObject origObject = reportDefController.ReportDefinition.FindObjectByName(objectName);

                // Fonts are changed on a clone and swapped in with Modify, as with the other
                // object edits.
                ISCRReportObject newObject = origObject.Clone(true);
                ConvertFont(newObject, false);

                reportDefController.ReportObjectController.Modify(origObject, newObject);
            }
        }

        /// <summary>
        /// Order matters: collect, pre-verify, relocate, snapshot objects, verify, post-verify,
        /// re-add objects, restore dates, fix fonts. Returns warnings and throws if any errors were
        /// collected.
        /// </summary>
        public string[] ConvertReport(ISCDReportClientDocument report, string conversionFilename)
        {
            // Conversion warnings
            _conversionWarnings = new List<string>();

            // Conversion errors, if possible (e.g., if sort or group fields reference unknown DB2 fields,
            // the report is going to fail and produce a completely unusable result).
            _conversionErrors = new List<string>();

            // Alias mappings for main report and embedded subreports
            _aliasTranslation = new Dictionary<string, Dictionary<string, string>>();

            // Report sort fields to preserve
            _savedSorts = new Dictionary<string, List<ISCRSort>>();

            // Several mapping files are pipe-separated and searched in the order given.
            _conversionFilenames = conversionFilename.Split('|');

            // The field pattern is built once per instance and reused across reports.
            if (_formulaSearch == null)
                _formulaSearch = new Regex(@"\{[^\{\=\n\r\.\}]*\.[^\{\=\n\r\.\}]*\}", RegexOptions.Compiled);

            // Get list of date-only field objects: Crystal may turn date-only fields into date-time
            // once the database is verified
            Dictionary<string, List<string>> dateOnlyFieldObjectNames = GetDateOnlyFieldObjectNames(report);

            // Get list of sub-report names
            Strings subreports = report.SubreportController.GetSubreportNames();

            // Read in conversion of unsupported functions (generic/base function support detection)
            if (_unsupportedFunctions == null)
            {
                // The list is read once per instance; later reports reuse it even if their mapping
                // files differ.
                string columnNames = ReadConversionFile("OtherSettings", "UnsupportedFunctions");

                if (columnNames != null && columnNames.Length > 0)
                    _unsupportedFunctions = new Regex(string.Format(@"(?im)(^|\s)({0})(\(|\s|$)", columnNames.Replace(';', '|')), RegexOptions.Compiled);
            }

            // Prepare report for migration
            PreVerifyDatabaseConversion(report.DataDefController, string.Empty);

            foreach (string subreport in subreports)
                PreVerifyDatabaseConversion(report.SubreportController.GetSubreport(subreport).DataDefController, subreport);

            // Point tables at their converted locations
            SetTableLocations(report);

            // Create a map of report object names -> report objects; main report key is string.Empty
            var reportObjects = new Dictionary<string, Dictionary<string, ISCRReportObject>>(StringComparer.OrdinalIgnoreCase);

            // Add main report object collection to hash
            reportObjects.Add(string.Empty, GetReportObjects(report.ReportDefController));

            // Add each subreport's object collection to hash
            foreach (string subreport in subreports)
                reportObjects.Add(subreport, GetReportObjects(report.SubreportController.GetSubreport(subreport).ReportDefController));

            // Verify database against the new table locations
            report.VerifyDatabase();

            // Clean up sort/grouping fields we changed the reference for, without the help of a subsequent verify DB call
            PostVerifyDatabaseConversion(report.DataDefController, string.Empty);

            foreach (string subreport in subreports)
                PostVerifyDatabaseConversion(report.SubreportController.GetSubreport(subreport).DataDefController, subreport);

            // Crystal throws an exception when modifying a field object to include DataDefinition.DataFields index 0, but 
            // does not throw an exception when adding a field object to the report that references a field in DataFields
            // not at index zero. Therefore, report heading objects, particularly charts, will only
            // convert given that field objects are added before field heading objects.
            ConvertUnmappedReportObjects(report.DataDefController, report.ReportDefController, reportObjects[string.Empty]);

            foreach (string subreport in subreports)
                ConvertUnmappedReportObjects(report.SubreportController.GetSubreport(subreport).DataDefController, report.SubreportController.GetSubreport(subreport).ReportDefController, reportObjects[subreport]);

            // Restore date-only format on fields that became date-time
            if (dateOnlyFieldObjectNames != null)
                SetDateOnlyFormat(report, dateOnlyFieldObjectNames);

            // Fix bad fonts used in older report versions
            ConvertFonts(report.ReportDefController);

            foreach (string subreport in subreports)
                ConvertFonts(report.SubreportController.GetSubreport(subreport).ReportDefController);

            // Cleared so later calls like SetReportConnection do not apply table mappings.
            _conversionFilenames = null;

            // If the report has one or more fatal conversion errors, stop here.
            if (_conversionErrors.Count > 0)
            {
                var message = new StringBuilder();

                foreach (string errorMessage in _conversionErrors)
                    message.AppendFormat("{0}\r\n", errorMessage);

                // Removes the final "\r\n"; the list is known to be non-empty here.
                message.Length -= 2;		// remove last \r\n

                throw new InvalidOperationException(message.ToString());
            }

            return _conversionWarnings.ToArray();
        }

        #endregion

        #region Report Inspection Support

        /// <summary>
        /// True as soon as any main or subreport table points at the ERP source.
        /// </summary>
        public bool HasERPTables(ISCDReportClientDocument report)
        {
            for (int i = 0; i < report.DatabaseController.Database.Tables.Count; i++)
            {
                ISCRTable table = report.DatabaseController.Database.Tables[i];
                if (IsERPConnection(table.ConnectionInfo))
                    return true;
            }

            foreach (string subreportName in report.SubreportController.GetSubreportNames())
            {
                SubreportClientDocument subreport = report.SubreportController.GetSubreport(subreportName);

                for (int i = 0; i < subreport.DatabaseController.Database.Tables.Count; i++)
                {
                    ISCRTable table = subreport.DatabaseController.Database.Tables[i];
                    if (IsERPConnection(table.ConnectionInfo))
                        return true;
                }
            }

            return false;
        }

        public void ConvertFonts(ISCDReportClientDocument report)
        {
            Strings subreports = report.SubreportController.GetSubreportNames();

            // Fix bad fonts used in older report versions
            ConvertFonts(report.ReportDefController);

            foreach (string subreport in subreports)
                ConvertFonts(report.SubreportController.GetSubreport(subreport).ReportDefController);
        }

        #endregion
    }
}
