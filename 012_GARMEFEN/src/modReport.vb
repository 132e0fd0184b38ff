' Reads report metadata: an expression's source text, a report's generated SQL, and one value per
' child entity of a union report. Each helper builds a browsable object, calls Refresh to load its
' rows, positions it with SSeek, then reads through CastMe or raw_data. GetUnionQueryChildren
' scopes its entity list by making the union-child group the entity's Parent before refreshing it.
Option Strict Off
Option Explicit On

Imports System.Data.Common
Imports FENVELIN

Module modReport
    Public Function GetExpressionSource(ByVal ExptrID As Long) As String
        Dim Retval As Object
        Dim data As New CData(GConfig.SVDConnectionString)
        Dim SQL As String

        Try
            SQL = "SELECT [source] FROM [expression] WHERE id = " & ExptrID
            Retval = data.ExecuteScalar(SQL)
        Catch
            ' An exception from the query, such as a failed connection, becomes an empty string
            ' and is not raised to the caller.
            Retval = ""
        End Try

        GetExpressionSource = CStr(Retval)
    End Function

    Public Function GetReportSQL(ByVal RepID As Long, Optional ByVal LimitRows As Long = -1, Optional ByVal DateFormat As String = "", Optional ByVal DateDelimiter As String = "", Optional ByVal ThisClauseOnly As String = "SQL", Optional ByVal SubstituteParams As Boolean = False, Optional ByVal ParamVals As Object = Nothing, Optional ByVal MatchParamIdentifiers As Boolean = True) As String
        Dim Report As IBrowsable

        Report = New CReport
        ' Hidden reports are included so any RepID can be found; Refresh loads the rows before
        ' SSeek positions on RepID.
        Report.CastMe.OverRideHiddenReportsFlag = True
        Report.Refresh()

        Report.SSeek(RepID)

        GetReportSQL = Report.CastMe.GetSQL(LimitRows, DateFormat, DateDelimiter, ThisClauseOnly, SubstituteParams, ParamVals, MatchParamIdentifiers)
        Report = Nothing
    End Function

    ''' <summary>
    ''' Returns one value per child entity of the report's union-child group, or Nothing when the
    ''' report has none.
    ''' </summary>
    Public Function GetUnionQueryChildren(ByRef Report As CReport, Optional ByVal ReturnFieldName As String = "entity_id") As Long()
        Dim GChildList As Long()
        Dim RptEntity As IBrowsable
        Dim TmpRptEntityGrp As IBrowsable
        Dim y As Long
        Dim Rpt As CReport

        TmpRptEntityGrp = New CRptEntityGrp
        TmpRptEntityGrp.Refresh()
        ' Positioning the group on eUnionChildReport (9) makes it the parent that scopes the
        ' entity query below.
        TmpRptEntityGrp.SSeek(enumRptEntityGroups.eUnionChildReport)

        RptEntity = New CRptEntity With {.ReportID = Report.CastBrowsable.ID}
        RptEntity.Parent = TmpRptEntityGrp
        RptEntity.Refresh()

        If Not RptEntity.NoData Then
            If ReturnFieldName = "consolidator" Then
                ' For consolidator lookups, a second report list is loaded once and then sought
                ' for each child, so it is not refreshed on every row.
                Rpt = New CReport
                With New ICast
                    .CastXBrowsable(Rpt).Refresh()
                End With
            End If

            y = 0
            Do While Not RptEntity.EOF
                ' The array grows by one on each row; GChildList starts as Nothing, so the first
                ' pass allocates index 0, and y tracks the same index.
                If IsArray(GChildList) Then
                    ReDim Preserve GChildList(UBound(GChildList) + 1)
                Else
                    ReDim GChildList(0)
                End If

                If ReturnFieldName = "comparator" Then
                    ' A null comparator defaults to 1.
                    GChildList(y) = MapNull(RptEntity.raw_data(ReturnFieldName), 1L)
                ElseIf ReturnFieldName = "consolidator" Then
                    With New ICast
                        .CastXBrowsable(Rpt).SSeek(RptEntity.raw_data("entity_id"))
                        ' Finds the child report by its entity_id and returns its consolidator, or
                        ' eNormalReport when that is null.
                        GChildList(y) = MapNull(.CastXBrowsable(Rpt).raw_data("consolidator"), CGroup.enumReportTypes.eNormalReport)
                    End With
                Else
                    GChildList(y) = RptEntity.raw_data(ReturnFieldName)
                End If

                RptEntity.MoveNext()
                y = y + 1
            Loop
        End If

        RptEntity = Nothing
        GetUnionQueryChildren = GChildList
    End Function

End Module
