' Builds a keyed collection of report objects, filtered by folder and by report kind. The Reports
' property passes its folder and naming options to mfunReports, asking for standard reports only.
' mfunReports loads report rows through a report browser whose parent is a group browser and
' copies the columns that the supported features allow into an array. It then checks read and
' execute permission on each row's folder and wraps each permitted row in a ReportBICore. The key
' each report gets depends on the KeyByName and KeyByObjectFunctionalGUID arguments and on the
' flag set through KeyReportsByCode, so that flag must be set before Reports is read.
Imports PLLIB
Imports ADOR
Imports System.Runtime.InteropServices

<ProgId("BICore.Application")>
Friend Class ApplicationBICore


    ''' <summary>
    ''' Set only through KeyReportsByCode and False until then; when true, and neither KeyByName nor
    ''' KeyByObjectFunctionalGUID is requested, mfunReports keys each report by its ReportCode.
    ''' </summary>
    Private mblnKeyreportsByCode As Boolean


    Public ReadOnly Property Reports(Optional ByVal FolderID As Integer = -1, Optional ByVal KeyByName As Boolean = False) As Collection
        Get
            ' StandardReportsOnly is passed as True, and the GUID, ETL and cube-definition options
            ' as False, so keys come from name, code or ID; a FolderID of -1 applies no folder
            ' restriction.
            Reports = mfunReports(FolderID, KeyByName, False, True, False, False)
        End Get
    End Property
    ''MetadataTool
    Public Function MetaDataTool() As MetaDataToolBICore
        MetaDataTool = New MetaDataToolBICore
    End Function


    Public WriteOnly Property KeyReportsByCode() As Boolean
        Set(ByVal Value As Boolean)
            mblnKeyreportsByCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns an empty Collection, not Nothing, when no rows come back or no row's folder passes
    ''' the permission check. A FolderID other than -1 must be found by SSeek, or an error is raised
    ''' before any report is read.
    ''' </summary>
    Private Function mfunReports(Optional ByVal FolderID As Integer = -1, _
                          Optional ByRef KeyByName As Boolean = False, _
                          Optional ByRef KeyByObjectFunctionalGUID As Boolean = False, _
          Optional ByVal StandardReportsOnly As Boolean = False, _
          Optional ByVal ETLObjectsOnly As Boolean = False, _
          Optional ByVal CubeDefReportsOnly As Boolean = False) As Collection
        '------------------------------------------------------------------------------------------
        ' Function: mfunReports
        '
        ' Parameters:
        '           FolderID is the folder where the report is filed under.
        '           KeyByName will allow one to set the key to the
        '           item by name, HOWEVER take note that if two objects have
        '           the same name in the same folder then the RUNTIME error -
        '           457 Key already associated with an element of this collections
        '           will result.
        ' Description:
        '           Returns all reports or multiple based on specified param else
        '           all reports.
        '------------------------------------------------------------------------------------------

        Dim objFolder As IBrowsable
        Dim objRPRT As IBrowsable
        Dim arrRprt As Object
        Dim intLoop As Integer
        Dim colReports As Collection
        Dim objTempReports As ReportBICore
        Dim blnCanBrowse As Boolean
        Dim strOutputTemplate As String

        objRPRT = New CXLentReport

        ' These options are set before the report browser is refreshed below, so the rows it reads
        ' already have them applied; hidden reports are included and marked through the Hidden
        ' property.
        With XCast.CastXReport(objRPRT)
            'Return hidden status reports too
            .OverRideHiddenReportsFlag = True
            .ETLObjectsOnly = ETLObjectsOnly
            .BrowseCubeDefsOnly = CubeDefReportsOnly
            .BrowseStandardReportsOnly = StandardReportsOnly

        End With


        objFolder = New CXLentGroup

        ' The group browser is refreshed so that SSeek can locate both the requested folder and,
        ' in the loop, each report's own folder.
        objFolder.Refresh()

        If FolderID <> -1 Then
            If objFolder.SSeek(FolderID) Then
                ' Unlike the Boolean PermissionCheck used for each row below, this assert form is
                ' applied to the requested folder before any report rows are read.
                XCast.CastIPermissionCheck(objFolder).AssertPermissionCheck(New Object() {eSecuredActions.eRead, eSecuredActions.eExecute}, -1)

            Else
                Err.Raise(vbObjectError, , "Folder " & FolderID & " not found")
            End If
        End If

        ' The parent link is set before Refresh and is cleared again once the rows have been
        ' copied out.
        objRPRT.Parent = objFolder
        objRPRT.Refresh()
        If FolderID = -1 Then
            ' Used to prevent old bug with filter being retained from first call with -1
            CType(objRPRT.RawData, Recordset).Filter = ""
        End If

        If Not objRPRT.NoData Then
            ' The branches test cumulative feature sets, and each larger column list only appends
            ' fields, so every field keeps the same array index: 0 to 6 always, 7 to 9 with
            ' feature 19, 10 with 23, 11 with 26 and 12 with 30. For example, with only features
            ' 19 and 23 supported, eleven fields are fetched, at indexes 0 to 10.
            If FeatureSupported(19) And FeatureSupported(23) And FeatureSupported(26) And FeatureSupported(30) Then
                ' GetRows returns a two-dimensional array indexed as (field, row), which is why
                ' the loop walks dimension 2 and selects fields by the first index.
                arrRprt = CType(objRPRT.RawData, Recordset).GetRows(Fields:=New Object() {"id", "name", "output_template", "gd_group_id", _
                                                                                         "description", "add_dt_stamp", "published", _
                                                                                         "sys_module", "system_code", "report_code", "access_level", "udf_chr_1", "functional_guid"})
            ElseIf FeatureSupported(19) And FeatureSupported(23) And FeatureSupported(26) Then
                arrRprt = CType(objRPRT.RawData, Recordset).GetRows(Fields:=New Object() {"id", "name", "output_template", "gd_group_id", _
                                                                                         "description", "add_dt_stamp", "published", _
                                                                                         "sys_module", "system_code", "report_code", "access_level", "udf_chr_1"})
            ElseIf FeatureSupported(19) And FeatureSupported(23) Then
                arrRprt = CType(objRPRT.RawData, Recordset).GetRows(Fields:=New Object() {"id", "name", "output_template", "gd_group_id", _
                                                                                         "description", "add_dt_stamp", "published", _
                                                                                         "sys_module", "system_code", "report_code", "access_level"})
            ElseIf FeatureSupported(19) Then
                arrRprt = CType(objRPRT.RawData, Recordset).GetRows(Fields:=New Object() {"id", "name", "output_template", "gd_group_id", _
                                                                                         "description", "add_dt_stamp", "published", _
                                                                                         "sys_module", "system_code", "report_code"})
            Else
                arrRprt = CType(objRPRT.RawData, Recordset).GetRows(Fields:=New Object() {"id", "name", "output_template", "gd_group_id", _
                                                                                         "description", "add_dt_stamp", "published"})
            End If
        End If

        ' The report browser is released once its rows are in arrRprt; the loop below uses only
        ' the array and the group browser.
        objRPRT.Parent = Nothing

        objRPRT = Nothing

        colReports = New Collection

        ' arrRprt stays unassigned when NoData is true, so IsArray skips the loop and an empty
        ' collection is returned.
        If IsArray(arrRprt) Then
            For intLoop = LBound(arrRprt, 2) To UBound(arrRprt, 2)
                ' Index 3 is gd_group_id. A report is left out when its folder cannot be found in
                ' the group browser or fails the read and execute check.
                If objFolder.SSeek(arrRprt(3, intLoop)) Then
                    blnCanBrowse = XCast.CastIPermissionCheck(objFolder).PermissionCheck(New Object() {eSecuredActions.eRead, eSecuredActions.eExecute}, -1)
                Else
                    blnCanBrowse = False
                End If
                If blnCanBrowse Then
                    objTempReports = New ReportBICore
                    With objTempReports
                        .Name = arrRprt(1, intLoop)
                        .ID = arrRprt(0, intLoop)

                        ' A null output_template becomes an empty string before
                        ' GetFullTemplateFilePath resolves it.
                        .TemplateFile = GetFullTemplateFilePath(MapNull(arrRprt(2, intLoop), ""), False, "")

                        .Description = MapNull(arrRprt(4, intLoop), "")
                        .CreatedDate = MapNull(arrRprt(5, intLoop), Nothing)
                        ' A null published value counts as the normal status, so only rows holding
                        ' the hidden status value are marked Hidden.
                        .Hidden = (MapNull(arrRprt(6, intLoop), CXLentReport.eReportPublishedStatus.eNormalPStatus) = CXLentReport.eReportPublishedStatus.eHiddenPStatus)
                        If FeatureSupported(19) Then
                            .ModuleCode = MapNull(arrRprt(7, intLoop), "")
                            .SystemCode = MapNull(arrRprt(8, intLoop), "")
                            .ReportCode = MapNull(arrRprt(9, intLoop), "")
                        End If
                        If FeatureSupported(23) Then
                            .AccessLevel = MapNull(arrRprt(10, intLoop), 0)
                        End If
                        If FeatureSupported(26) Then
                            strOutputTemplate = MapNull(arrRprt(11, intLoop), "")
                            ' The > "" test is true for any non-empty text, so system variables
                            ' are substituted only when udf_chr_1 holds text; an empty value is
                            ' stored as it is.
                            If strOutputTemplate > "" Then strOutputTemplate = SubstituteSysVars(strOutputTemplate, False, False, False, Nothing, Nothing, False)
                            .DocumentationFile = strOutputTemplate
                        End If

                        If FeatureSupported(30) Then
                            .ObjectFunctionalGUID = MapNull(arrRprt(12, intLoop), "")
                        End If



                        .Parent = Me

                        ' The first report with a given name or code gets that value as its key,
                        ' and later duplicates get it with " (R<ID>)" appended; for example, a
                        ' second report named Sales with ID 42 is keyed "Sales (R42)". A duplicate
                        ' GUID falls back to ReportCode plus the ID.
                        If KeyByName Then

                            If IsInEditsCollection(colReports, .Name) Then
                                .Key = .Name & " (R" & .ID & ")"
                            Else
                                .Key = .Name
                            End If
                        ElseIf KeyByObjectFunctionalGUID Then
                            If IsInEditsCollection(colReports, .ObjectFunctionalGUID) Then
                                .Key = .ReportCode & " (R" & .ID & ")"
                            Else
                                .Key = .ObjectFunctionalGUID
                            End If
                        ElseIf mblnKeyreportsByCode Then
                            If IsInEditsCollection(colReports, .ReportCode) Then
                                .Key = .ReportCode & " (R" & .ID & ")"
                            Else
                                .Key = .ReportCode
                            End If
                        Else
                            If Not IsInEditsCollection(colReports, "R" & .ID) Then
                                .Key = "R" & .ID
                            End If
                        End If

                        ' Collection.Add raises an error on a key already present, so the
                        ' suffixing above is what lets reports with duplicate names or codes into
                        ' the same collection.
                        colReports.Add(Item:=objTempReports, Key:=.Key)

                    End With
                End If
            Next
        End If


        mfunReports = colReports

        objTempReports = Nothing
        colReports = Nothing

        objFolder = Nothing

    End Function

End Class
