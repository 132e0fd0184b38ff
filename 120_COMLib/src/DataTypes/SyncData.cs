using System.Configuration;

namespace COMLib.DataTypes
{
	public partial class SyncData
	{
		private static SyncData s_instance;

		/// <summary>
		/// Settings are read once on first access of Instance; later config changes are not seen.
		/// </summary>
		protected SyncData()
		{
			GeneratePaycheckCount = 0;
			GeneratePrenoteCount = 0;

			CompanyAddressLine1 = ConfigurationManager.AppSettings["CompanyAddressLine1"];
			CompanyAddressLine2 = ConfigurationManager.AppSettings["CompanyAddressLine2"];
			CompanyCity = ConfigurationManager.AppSettings["CompanyCity"];
			CompanyState = ConfigurationManager.AppSettings["CompanyState"];
			CompanyZip = ConfigurationManager.AppSettings["CompanyZip"];
			CompanyEmail = ConfigurationManager.AppSettings["CompanyEmail"];
			CompanyName = ConfigurationManager.AppSettings["CompanyName"];
			CompanyPhoneNumber = ConfigurationManager.AppSettings["CompanyPhoneNumber"];
			CompanyFEIN = ConfigurationManager.AppSettings["CompanyFEIN"];
			CompanyDDAccountNumber = ConfigurationManager.AppSettings["CompanyDDAccountNumber"];
			CompanyDDRoutingNumber = ConfigurationManager.AppSettings["CompanyDDRoutingNumber"];
			EmployeeAddressLine1 = ConfigurationManager.AppSettings["EmployeeAddressLine1"];
			EmployeeAddressLine2 = ConfigurationManager.AppSettings["EmployeeAddressLine2"];
			EmployeeCity = ConfigurationManager.AppSettings["EmployeeCity"];
			EmployeeState = ConfigurationManager.AppSettings["EmployeeState"];
			EmployeeZip = ConfigurationManager.AppSettings["EmployeeZip"];
			Department = ConfigurationManager.AppSettings["Department"];
			IndividualAcctNumber = ConfigurationManager.AppSettings["IndividualAcctNumber"];
			IndividualFirstName = ConfigurationManager.AppSettings["IndividualFirstName"];
			IndividualID = ConfigurationManager.AppSettings["IndividualID"];
			IndividualLastName = ConfigurationManager.AppSettings["IndividualLastName"];
			IndividualMiddleName = ConfigurationManager.AppSettings["IndividualMiddleName"];
			IndividualName = ConfigurationManager.AppSettings["IndividualName"];
			RoutingNumber = ConfigurationManager.AppSettings["RoutingNumber"];
			SocialSecurityNumber = ConfigurationManager.AppSettings["SocialSecurityNumber"];
            // A missing or non-numeric OffsetPaycheckDate throws here, so Instance cannot be
            // created.
            OffsetPaycheckDate = int.Parse(ConfigurationManager.AppSettings["OffsetPaycheckDate"]);
        }

		/// <summary>
		/// Lazy singleton without locking.
		/// </summary>
		public static SyncData Instance
		{
			get { return s_instance ?? (s_instance = new SyncData()); }
		}

		/// <summary>
		/// Unsigned so counts cannot be negative; both start at 0.
		/// </summary>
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
		public int OffsetPaycheckDate { get; set; }
    }
}
