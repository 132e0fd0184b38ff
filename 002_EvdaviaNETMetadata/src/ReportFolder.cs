/*
 * Loads report folders from the groups table and, for one folder, the reports that group_detail
 * lists as its members. Only groups with at least one member_type 1 row are selected. The Reports
 * list is built once per ID by reading the member ids and matching each one against a single row
 * set of every report. Setting ID clears that list.
 */
using System.Collections.Generic;
using System.Data;

namespace Evdavia.NET.Metadata
{
    /// <summary>
    /// The Folder class contains all the metadata and reports contained in a folder.
    /// </summary>
    public class ReportFolder : MetadataBase
    {
        private List<Report> _reports;
        private int _ID;
        private string _tenantCode;

        internal override string DBTableName { get { return "groups"; } }

        internal ReportFolder(string svdConnectionString, string tenantCode)
            : base(svdConnectionString)
        {
            _tenantCode = tenantCode;
            // DISTINCT collapses the join to one row per folder, since a folder with several
            // members would otherwise appear once per member.
            SetData("select distinct [groups].id, [groups].name from [groups] inner join [group_detail] on [group_detail].[group_id] = [groups].id where member_type = 1 order by [groups].id");
        }

        internal ReportFolder(string svdConnectionString, string tenantCode, int reportFolderID)
            : base(svdConnectionString)
        {
            _tenantCode = tenantCode;
            // This query has no DISTINCT, so a folder with three member rows comes back as three
            // identical id and name rows.
            SetData("select [groups].id, [groups].name from [groups] inner join [group_detail] on [group_detail].[group_id] = [groups].id where member_type = 1 and [group_id]=" + reportFolderID);
        }

        internal ReportFolder(string svdConnectionString, DataRow dr, string tenantCode)
            : base(svdConnectionString)
        {
            _tenantCode = tenantCode;
            SetData(dr);
        }

        [MetaDataField("id", typeof(int), false, true)]
        public int ID
        {
            get { return _ID; }
            // Clears the cached Reports so the next read rebuilds it for the new folder.
            set
            {
                // Like Report.ID, setting this clears the cached Reports list.
                _ID = value;
                _reports = null;
            }
        }

        [MetaDataField("name", typeof(string), true)]
        public string Name { get; set; }

        public List<Report> Reports
        {
            get
            {
                if (_reports == null)
                {
                    _reports = new List<Report>();
                    // Generate report lists.
                    Report r = new Report(SVDConnectionString, _tenantCode);
                    // The join to report keeps only member ids that exist as reports. A repeated
                    // member row therefore adds that report more than once.
                    string SQL = "select member_id from [group_detail] inner join report on report.id = [group_detail].member_id where group_id = " + ID.ToString();
                    foreach (DataRow drReportFolder in _GData.GetDataTable(SQL).Rows)
                    {
                        // The shared row set is rewound for each member id and scanned in full.
                        // With 2 members and 50 reports this makes 100 comparisons.
                        r.MoveFirst();
                        while (true)
                        {
                            if (r.ID == (int)drReportFolder["member_id"])
                            {
                                // Copying the current row into a new Report matters because r
                                // itself keeps moving through the row set.
                                Report repToAdd = new Report(SVDConnectionString, r.DataRow, _tenantCode);
                                _reports.Add(repToAdd);
                            }

                            if (r.IsLast) { break; }
                            r.MoveNext();
                        }
                    }
                }

                return _reports;
            }
        }
    }
}
