''' <summary>
''' Declares the enumerations for security settings; SecurityManager uses eAccessMode to set its
''' role access modes. eAccessMode and eRestrictiveStatus start at 1, so their second members equal
''' 2. eMetaDataObjectType starts at 1, and eIxmerixWSLoginModes starts at 0. eSecuredActions gives
''' each object group its own block of codes 100 apart: the Report group starts at 10101, Folder at
''' 10201, Cnt at 10301, and so on up to the AdminConnType group at 10901. Within a block, each
''' member without an explicit value is one more than the previous member, so ReportOpen is 10102.
''' </summary>
Public Module modEnum

    Public Enum eIxmerixWSLoginModes
        ePrompt
        eStandard
        eIntegrated
        eWorkstaion
    End Enum

    Public Enum eAccessMode
        ExplicitGrant = 1
        ExplicitRevoke
    End Enum

    Public Enum eRestrictiveStatus
        Grant = 1
        Revoke
    End Enum

    Public Enum eMetaDataObjectType
        ConnectionType = 1
        Connection
        Container
        Expression
        Folder
        Report
        ReportEntity
        Root
        AdminRoot
        AdminConnection
        AdminContainer
        AdminConnType
    End Enum

    Public Enum eSecuredActions
        ReportAll = 10101
        ReportOpen
        ReportEdit
        ReportDelete
        ReportMove
        ReportCopy
        ReportUse
        ReportHistory
        ReportExport
        ReportEditTemplate
        FolderAll = 10201
        FolderOpen
        FolderAddChildren
        FolderEdit
        FolderDelete
        FolderUse
        CntUseInReport = 10301
        CntSelectForReport
        ConnUseInReport = 10401
        RootAll = 10501
        RootOpen
        RootAddChildren
        RootToggleOutputMode
        AdminRootAll = 10601
        AdminRootOpen
        AdminRootAddChildren
        AdminRootEdit
        AdminRootLicenseMngr
        AdminRootMetaBaseUpd
        AdminRootCommunity
        AdminRootConfigRender
        AdminRootMngLogs
        AdminConnall = 10701
        AdminConnOpen
        AdminConnAddChildren
        AdminConnEdit
        AdminConnDelete
        AdminConnMove
        AdminConnCopy
        AdminConnUse
        AdminConnImportReport
        AdminCntAll = 10801
        AdminCntOpen
        AdminCntAddChildren
        AdminCntEdit
        AdminCntDelete
        AdminCntMove
        AdminCntCopy
        AdminCntUse
        AdminConnTypeAll = 10901
        AdminConnTypeOpen
        AdminConnTypeAddChildren
        AdminConnTypeEdit
        AdminConnTypeDelete
        AdminConnTypeCreateMBFile = 10905
    End Enum

End Module
