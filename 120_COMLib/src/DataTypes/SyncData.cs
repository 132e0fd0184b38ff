/*
 * Lazily created singleton holding the values the processors put into generated prenotes and
 * paychecks. It has two counts set by the caller, plus company, employee and individual fields and
 * a day offset read once from app settings when Instance is first used. Settings are read only in
 * the constructor, so later edits to a config file are not seen by the running process, though the
 * setters let a host override values at run time.
 */
using System;
using System.Configuration;

namespace COMLib.DataTypes
{
	public partial class SyncData
	{
		private static SyncData s_instance;

		protected SyncData()
		{
			// Counts start at zero, so DataOut for paychecks or prenotes writes an empty root
			// until a caller raises them.
			GeneratePaycheckCount = 0;
			GeneratePrenoteCount = 0;

			// A COM host reads its own .config, not the COMLib.dll.config shipped beside this
			// library: a setting the host lacks is read from the library's own.
			KeyValueConfigurationCollection shipped = ConfigurationManager.OpenExeConfiguration(typeof(SyncData).Assembly.Location).AppSettings.Settings;
			// The host value wins; if the host lacks the key the shipped file's value is used, and
			// if both lack it the result is null.
			Func<string, string> appSetting = key => ConfigurationManager.AppSettings[key] ?? shipped[key]?.Value;

			CompanyAddressLine1 = appSetting("CompanyAddressLine1");
			CompanyAddressLine2 = appSetting("CompanyAddressLine2");
			CompanyCity = appSetting("CompanyCity");
			CompanyState = appSetting("CompanyState");
			CompanyZip = appSetting("CompanyZip");
			CompanyEmail = appSetting("CompanyEmail");
			CompanyName = appSetting("CompanyName");
			CompanyPhoneNumber = appSetting("CompanyPhoneNumber");
			CompanyFEIN = appSetting("CompanyFEIN");
			CompanyDDAccountNumber = appSetting("CompanyDDAccountNumber");
			CompanyDDRoutingNumber = appSetting("CompanyDDRoutingNumber");
			EmployeeAddressLine1 = appSetting("EmployeeAddressLine1");
			EmployeeAddressLine2 = appSetting("EmployeeAddressLine2");
			EmployeeCity = appSetting("EmployeeCity");
			EmployeeState = appSetting("EmployeeState");
			EmployeeZip = appSetting("EmployeeZip");
			Department = appSetting("Department");
			IndividualAcctNumber = appSetting("IndividualAcctNumber");
			IndividualFirstName = appSetting("IndividualFirstName");
			IndividualID = appSetting("IndividualID");
			IndividualLastName = appSetting("IndividualLastName");
			IndividualMiddleName = appSetting("IndividualMiddleName");
			IndividualName = appSetting("IndividualName");
			RoutingNumber = appSetting("RoutingNumber");
			SocialSecurityNumber = appSetting("SocialSecurityNumber");
            // int.Parse throws when the setting is missing from both files or is not an integer.
            // Without it the singleton cannot be created, and every DataOut and DataIn fails
            // because they all reach SyncData.Instance.
            OffsetPaycheckDate = int.Parse(appSetting("OffsetPaycheckDate"));
        }

		public static SyncData Instance
		{
			get { return s_instance ?? (s_instance = new SyncData()); }
		}

		public uint GeneratePrenoteCount { get; set; }
		public uint GeneratePaycheckCount { get; set; }
		public string CompanyAddressLine1 { get; set; }
		public string CompanyAddressLine2 { get; set; }
		public string CompanyCity { get; set; }
		public string CompanyState { get; set; }
		public string CompanyZip { get; set; }
		public string CompanyEmail { get; set; }
		public string CompanyName { get; set; }
		public string CompanyPhoneNumber { get; set; }
		public string CompanyFEIN { get; set; }
		public string CompanyDDAccountNumber { get; set; }
		public string CompanyDDRoutingNumber { get; set; }
		public string EmployeeAddressLine1 { get; set; }
		public string EmployeeAddressLine2 { get; set; }
		public string EmployeeCity { get; set; }
		public string EmployeeState { get; set; }
		public string EmployeeZip { get; set; }
		public string Department { get; set; }
		public string IndividualAcctNumber { get; set; }
		public string IndividualFirstName { get; set; }
		public string IndividualID { get; set; }
		public string IndividualLastName { get; set; }
		public string IndividualMiddleName { get; set; }
		public string IndividualName { get; set; }
		public string RoutingNumber { get; set; }
		public string SocialSecurityNumber { get; set; }
		/// <summary>
		/// Days added to today for a paycheck's EffectiveDate: 3 gives three days ahead, -2 two
		/// days back, and 0 today.
		/// </summary>
		public int OffsetPaycheckDate { get; set; }
    }
}
