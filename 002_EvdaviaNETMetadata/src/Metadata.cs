namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// Entry point: reads report metadata from the repository for one tenant.
    /// </summary>
    public class Metadata
    {
        private string _svdConnectionString;
        private string _tenantCode;

        public Metadata(string svdConnectionString, string tenantCode)
        {
            _svdConnectionString = svdConnectionString;
            _tenantCode = tenantCode;
        }

        public Report GetReport(int ID)
        {
            return new Report(_svdConnectionString, ID, _tenantCode);
        }

        /// <summary>
        /// A cursor over the folders that hold reports.
        /// </summary>
        public ReportFolder GetReportFolders()
        {
            return new ReportFolder(_svdConnectionString, _tenantCode);
        }
    }
}
