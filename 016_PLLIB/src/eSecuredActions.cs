namespace PLLIB
{
	/// <summary>
	/// Each value is 10000 plus 100 times the object group plus the action number. For example,
	/// ReportDelete is 10000 + 1·100 + 4 = 10104, and FolderEdit is 10000 + 2·100 + 4 = 10204.
	/// </summary>
	public enum eSecuredActions
	{
		/// <summary>
		/// In each group the "All" member takes action number 01.
		/// </summary>
		ReportAll = 10101,
		ReportOpen = 10102,
		ReportEdit = 10103,
		ReportDelete = 10104,
		ReportMove = 10105,
		ReportCopy = 10106,
		ReportUse = 10107,
		ReportHistory = 10108,
		ReportExport = 10109,
		ReportEditTemplate = 10110,
		FolderAll = 10201,
		FolderOpen = 10202,
		FolderAddChildren = 10203,
		FolderEdit = 10204,
		FolderDelete = 10205,
		FolderUse = 10206,
		CntUseInReport = 10301,
		CntSelectForReport = 10302,
		ConnUseInReport = 10401,
		RootAll = 10501,
		RootOpen = 10502,
		RootAddChildren = 10503,
		RootToggleOutputMode = 10504,
		AdminRootAll = 10601,
		AdminRootOpen = 10602,
		AdminRootAddChildren = 10603,
		AdminRootEdit = 10604,
		AdminRootLicenseMngr = 10605,
		AdminRootMetaBaseUpd = 10606,
		AdminRootCommunity = 10607,
		AdminRootConfigRender = 10608,
		AdminRootMngLogs = 10609,
		AdminConnall = 10701,
		AdminConnOpen = 10702,
		AdminConnAddChildren = 10703,
		AdminConnEdit = 10704,
		AdminConnDelete = 10705,
		AdminConnMove = 10706,
		AdminConnCopy = 10707,
		AdminConnUse = 10708,
		AdminConnImportReport = 10709,
		AdminCntAll = 10801,
		AdminCntOpen = 10802,
		AdminCntAddChildren = 10803,
		AdminCntEdit = 10804,
		AdminCntDelete = 10805,
		AdminCntMove = 10806,
		AdminCntCopy = 10807,
		AdminCntUse = 10808,
		AdminConnTypeAll = 10901,
		AdminConnTypeOpen = 10902,
		AdminConnTypeAddChildren = 10903,
		AdminConnTypeEdit = 10904,
		AdminConnTypeDelete = 10905,
		AdminConnTypeCreateMBFile = 10905
	}
}
