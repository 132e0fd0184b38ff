''' <summary>
''' Narrows a recordset by the results of sub-reports and runs the child reports derived from a
''' report. ParallelFilterData runs each sub-query in turn, flattens its rows into a value list and
''' passes it to an external filter object together with the position of the matching report alias.
''' RunAllUnionQueries runs every derived child report to its own output file. Both depend on
''' GetUnionQueryChildren, which returns a zero-based array with one entry per child row.
''' RunAllUnionQueries calls it twice with different field names and relies on the two arrays lining
''' up index for index.
''' </summary>
Module modParallelFilter


    Public Sub ParallelFilterData(ReportID As Integer, ByRef data As ADODB.Recordset, SubQueryIDs As Object, OperatorID As CXLentOperator.eOperators, FieldCheckNames As Object)
        Dim x As Integer
        Dim ReportRan As Boolean
        Dim myRepSet As ADODB.Recordset
        Dim mdObj As Object
        Dim mFilt As Object
        ' Get the aliases for the report ids we have passed

        Dim MyReportAliases As ADODB.Recordset = CType(modMetaData.GetReportAliases(ReportID), ADODB.Recordset)
        ' Ends as the zero-based index of the alias whose first field equals FieldCheckNames(x);
        ' if no alias matches, it ends equal to the alias count.
        Dim myposition As Integer
        Dim Found As Boolean
        Dim FilteredData As ADODB.Recordset
        ' Each pass filters the previous pass's output, so the filters stack and a row survives
        ' only if it passes every sub-query; SubQueryIDs and FieldCheckNames are read with the
        ' same index, so their bounds must match.
        For x = LBound(SubQueryIDs) To UBound(SubQueryIDs)
            MyReportAliases.MoveFirst()
            myposition = 0
            Found = False
            Do While Not MyReportAliases.EOF And Not Found
                If MyReportAliases.Fields(0).Value = FieldCheckNames(x) Then
                    Found = True
                Else
                    myposition += 1
                    MyReportAliases.MoveNext()
                End If
            Loop

            ' The sub-report's rows come back through myRepSet; the fourth argument is True only
            ' when eLaunchMode is one of the two shortcut-group run modes.
            ReportRan = RunReportByID(CInt(SubQueryIDs(x)), goShellInfo, -1, IsIn(New Object() {eRunMode.eShortCutGroup, eRunMode.eShortCutGroupNoAbort}, eLaunchMode), "", True, myRepSet, False, False, False, "", CXLentRender.eSupportedOutputFormats.eXLS, False, False, "", Nothing, False)
            If Not (myRepSet.EOF And myRepSet.BOF) Then
                ' GetRows(-1) gives a two-dimensional field-by-row array, which is flattened into
                ' a single list of values; an empty result passes Nothing as the list instead.
                mFilt = myRepSet.GetRows(-1)
                mFilt = Array2DTo1D(mFilt, -1)
            Else
                mFilt = Nothing
            End If

            If myRepSet.State = ADODB.ObjectStateEnum.adStateOpen Then myRepSet.Close()
            myRepSet = Nothing

            mdObj = TryGetObject("PLPLUGA.PLRecSetFilter", True, "CANT_GET_OBJECT")
            ' The old data recordset is closed before being replaced, so the caller's ByRef data
            ' ends holding the last filter's result.
            FilteredData = CType(mdObj.Filter(data, mFilt, myposition, OperatorID), ADODB.Recordset)
            If data.State = ADODB.ObjectStateEnum.adStateOpen Then data.Close()
            data = FilteredData
            FilteredData = Nothing

        Next
        ' Close off the reference to PLPLUGA - we don't want to keep it open

        If MyReportAliases.State = ADODB.ObjectStateEnum.adStateOpen Then MyReportAliases.Close()
        MyReportAliases = Nothing
        mdObj = Nothing
        myRepSet = Nothing

    End Sub



    ''' <summary>
    ''' Returns the upper bound of the child array, so three children give 2; with no children the
    ''' function returns 0, the same as for one child.
    ''' </summary>
    Public Function RunAllUnionQueries(ByRef Report As CXLentReport, Optional ExternalMasterDataFile As String = "") As Integer
        ' loop through each of the sub queries and execute it. store the resulting recordclass in the SubRecordsets dictionary
        Dim myCHildren As Object
        Dim FilterType As Object
        Dim i As Integer

        ' Get the children ids of this report
        myCHildren = GetUnionQueryChildren(Report)


        FilterType = GetUnionQueryChildren(Report, "filt_type")


        If IsArray(myCHildren) Then
            Dim ReportRan As Boolean
            Dim outfile As String
            Dim rs As ADODB.Recordset = Nothing
            Dim overrideme As Boolean

            ' Children are run from the last index down to the first.
            For i = UBound(myCHildren) To LBound(myCHildren) Step -1
                ' Every "." in the file name is replaced, e.g. "master.xls" with child 12 gives
                ' "master_subrpt12.xls". An empty master name gives an empty outfile.
                Dim nameStart As Integer = Math.Max(InStrRev(ExternalMasterDataFile, "\"), InStrRev(ExternalMasterDataFile, "/"))
                ' Only the part after the last "\" or "/" is rewritten, so "C:\v1.2\master.xls"
                ' with child 12 gives "C:\v1.2\master_subrpt12.xls"; with no slash, nameStart is 0
                ' and the whole string is rewritten.
                outfile = Left(ExternalMasterDataFile, nameStart) & Replace(Mid(ExternalMasterDataFile, nameStart + 1), ".", "_subrpt" & myCHildren(i) & ".")
                overrideme = False
                ' A null filt_type counts as False; FilterType(i) belongs to myCHildren(i) because
                ' both arrays are built from the same child rows in the same order.
                Dim suppressErrorMessage As Boolean = CBool(MapNull(FilterType(i), False))
                ReportRan = RunReportByID(CInt(myCHildren(i)), goShellInfo, -1, False, "", True, rs, True, True, suppressErrorMessage, "", CXLentRender.eSupportedOutputFormats.eXLS, False, Report.ApplyFieldAliasing, outfile, Nothing, overrideme)
                ' overrideme is reset to False before each run and read afterwards; the no-data
                ' error is raised only when the filter type flag is also set.
                If overrideme And suppressErrorMessage Then GLOB.AXLentAdmin.Errors.Item("UNION_REP_NO_DATA").RaiseMe(New Object() {myCHildren(i)})
                If Not ReportRan Then
                    GLOB.AXLentAdmin.Errors.Item("UNION_REP_DELETED_DUE_TO_ERROR").RaiseMe(New Object() {myCHildren(i)})
                End If
            Next
            RunAllUnionQueries = UBound(myCHildren)
        End If

    End Function

    ''' <summary>
    ''' Loads the report's eDerivedFrom entity rows and returns one value per row in row order,
    ''' chosen by ReturnFieldName. If there are no rows, it returns an unfilled Object rather than
    ''' an array, which is why callers test IsArray.
    ''' </summary>
    Public Function GetUnionQueryChildren(ByRef Report As CXLentReport, Optional ReturnFieldName As String = "entity_id") As Object
        Dim SourceRows As Object
        Dim i As Integer
        Dim iGrp As New CXLentRptEntityGrp
        iGrp.Parent = Report
        iGrp.Refresh()
        iGrp.SSeek(eRepEntities.eDerivedFrom)
        Dim iChildren As New CXLentRptEntity
        iChildren.Parent = iGrp
        iChildren.Refresh()
        Dim iFile As CXLentReport
        Dim iContainer As PLLIB.IBrowsable

        With iChildren
            If Not .NoData Then
                ' The report browser is opened only for the two modes that look up each child's
                ' own report record.
                If ReturnFieldName = "consolidator" Or ReturnFieldName = SOURCE_CONTAINER_TYPE Then
                    iFile = New CXLentReport
                    XCast.CastXReport(iFile).OverRideHiddenReportsFlag = True  ' open across all in case of security that strips files
                    XCast.CastXReport(iFile).OverRidePastelOnlyFlag = True
                    DirectCast(UpgradeSupport.PLLIBICast_definst, PLLIB.ICast).CastXBrowsable(iFile).Refresh()
                End If
                i = 0
                Do While Not .EOF
                    ' The array grows by one element per row, so the first row creates
                    ' SourceRows(0).
                    If IsArray(SourceRows) Then
                        ReDim Preserve SourceRows(UBound(SourceRows) + 1)
                    Else
                        ReDim SourceRows(0)
                    End If

                    If ReturnFieldName = "comparator" Then
                        ' A null comparator counts as 1.
                        SourceRows(i) = CInt(MapNull(CType(.RawData, ADOR.Recordset).Fields(ReturnFieldName).Value, 1))
                    ElseIf ReturnFieldName = "consolidator" Then
                        DirectCast(UpgradeSupport.PLLIBICast_definst, PLLIB.ICast).CastXBrowsable(iFile).SSeek(CType(.RawData, ADOR.Recordset).Fields("entity_id").Value)
                        SourceRows(i) = MapNull(CType(DirectCast(UpgradeSupport.PLLIBICast_definst, PLLIB.ICast).CastXBrowsable(iFile).RawData, ADOR.Recordset).Fields("consolidator").Value, CXLentGroup.enumReportTypes.eNormalReport)
                    ElseIf ReturnFieldName = SOURCE_CONTAINER_TYPE Then
                        DirectCast(UpgradeSupport.PLLIBICast_definst, PLLIB.ICast).CastXBrowsable(iFile).SSeek(CType(.RawData, ADOR.Recordset).Fields("entity_id").Value)
                        iContainer = iFile.MyContainer
                        If Not iContainer.NoData Then
                            SourceRows(i) = XCast.CastXContainer(iContainer).ContainerSourceType
                        Else
                            ' -2 marks a child whose container has no data.
                            SourceRows(i) = -2
                        End If

                    Else
                        ' Any other field name is read straight from the child row, and nulls are
                        ' left unchanged.
                        SourceRows(i) = CType(.RawData, ADOR.Recordset).Fields(ReturnFieldName).Value
                    End If
                    .MoveNext()
                    i += 1
                Loop
            End If
        End With


        GetUnionQueryChildren = SourceRows
    End Function

End Module
