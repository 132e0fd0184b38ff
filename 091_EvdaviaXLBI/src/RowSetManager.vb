''' <summary>
''' Returns RowSet objects.
''' </summary>
''' <remarks>
''' </remarks>
Public Class RowSetManager
    ''' <summary>
    ''' Workbook COM object used by every lookup in this class; it must expose CustomXMLParts, and
    ''' it is passed on to RowSet loading, part deletion and ReportManager.
    ''' </summary>
    Private mobjWB As Object
    Public Sub New(ByVal workbook As Object)
        mobjWB = workbook
    End Sub
    ''' <summary>
    ''' Builds the row set in memory only: nothing is written to the workbook, and the name is not
    ''' checked against existing row sets.
    ''' </summary>
    Public Function GetNewRowSet(ByVal rowSetName As String) As RowSet
        Dim objRowSet As New RowSet
        objRowSet.Name = rowSetName
        Return objRowSet
    End Function
    ''' <summary>
    ''' Loading by name is left to RowSet.LoadFromWorkbook, so what happens with an unknown name
    ''' depends on that method; CopyRowSet calls DoesRowSetExist before it gets here.
    ''' </summary>
    Public Function GetExistingRowset(ByVal rowSetName As String) As RowSet
        Dim objRowSet As New RowSet()
        objRowSet.LoadFromWorkbook(mobjWB, rowSetName)
        Return objRowSet
    End Function
    Public Function CopyRowSet(ByVal rowSetNameToCopyFrom As String, ByVal rowSetNameToCopyTo As String) As RowSet
        ' Both checks use the case-insensitive DoesRowSetExist, so copying "Sales" to "SALES" is
        ' refused as already existing.
        If DoesRowSetExist(rowSetNameToCopyTo) Then
            Throw New Exception(rowSetNameToCopyTo & LangResource.GetResValue("ALXLBISDK_ROWSETMANAGER_COPYROWSET_ALREADY_EXISTS", " already exists"))
        End If
        If Not DoesRowSetExist(rowSetNameToCopyFrom) Then
            Throw New Exception(rowSetNameToCopyFrom & LangResource.GetResValue("ALXLBISDK_ROWSETMANAGER_COPYROWSET_DOESNT_EXIST", " doesn't exist"))
        End If

        Dim rsCopyFrom = GetExistingRowset(rowSetNameToCopyFrom)
        ' The source is reloaded from the workbook and then given a blank ID and the target name;
        ' nothing is saved here, so the copy exists only in memory until the caller stores it.
        rsCopyFrom.ID = ""
        rsCopyFrom.Name = rowSetNameToCopyTo

        Return rsCopyFrom
    End Function
    Public Sub DeleteRowSet(ByVal rowSetName As String, Optional ByVal ThrowErrorIfUsedInAnyReport As Boolean = True)
        If Not DoesRowSetExist(rowSetName) Then
            Throw New Exception(rowSetName & LangResource.GetResValue("ALXLBISDK_ROWSETMANAGER_DELETEROWSET_DOESNT_EXIST", " doesn't exist"))
        End If

        ' Row set parts are keyed by the fixed GUID prefix, a "|" and the row set name; the whole
        ' custom XML part is removed.
        GetCustomXMLPartForSerialisedXLBIObject(mobjWB, "af2b0670-a247-492b-81fd-5dd8a4fd736f" & "|" & rowSetName).Delete()
    End Sub
    ''' <summary>
    ''' Each call rereads every custom XML part through GetRowsetNameList and compares names without
    ''' regard to case.
    ''' </summary>
    Public Function DoesRowSetExist(ByVal rowSetName As String) As Boolean
        For Each b In GetRowsetNameList()
            If b.ToUpper = rowSetName.ToUpper Then Return True
        Next
        Return False
    End Function
    ''' <summary>
    ''' A part counts as a row set when its root element has an attribute named ID (any case) whose
    ''' value starts with the GUID prefix; the value of its NAME attribute is then collected, e.g.
    ''' id="AF2B...|Budget" name="Budget" adds "Budget".
    ''' </summary>
    Public Function GetRowsetNameList() As List(Of String)
        Dim oXMLParts As Object = Nothing
        Dim lstRowSets As New List(Of String)
        ' CustomXMLParts and the attribute collections are 1-based, hence the loops from 1 to
        ' Count.
        For intCounter = 1 To mobjWB.CustomXMLParts.Count
            oXMLParts = mobjWB.CustomXMLParts(intCounter)
            If oXMLParts.DocumentElement.Attributes.Count > 0 Then
                For intAttribCounter = 1 To oXMLParts.DocumentElement.Attributes.Count
                    If oXMLParts.DocumentElement.Attributes(intAttribCounter).BaseName.ToString.ToUpper = "ID" Then
                        ' Like with a trailing "*" is a prefix match; both sides are upper-cased
                        ' so the match ignores case.
                        If oXMLParts.DocumentElement.Attributes(intAttribCounter).Text.ToString.ToUpper Like "af2b0670-a247-492b-81fd-5dd8a4fd736f".ToUpper & "*" Then
                            For intAttribCounter2 = 1 To oXMLParts.DocumentElement.Attributes.Count
                                If oXMLParts.DocumentElement.Attributes(intAttribCounter2).BaseName.ToString.ToUpper = "NAME" Then
                                    lstRowSets.Add(oXMLParts.DocumentElement.Attributes(intAttribCounter2).Text)
                                End If
                            Next
                            ' Stops after the first matching ID attribute so each part is listed
                            ' at most once.
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        Return lstRowSets
    End Function

    ''' <summary>
    ''' A report counts only when the Name of its first vertical group-by column equals rowSetName
    ''' exactly, with case mattering; later group-by columns are not checked. A null or empty name
    ''' returns an empty list, and otherwise every report is fully loaded.
    ''' </summary>
    Public Function GetReportLayoutsUsingRowSet(ByVal rowSetName As String) As List(Of String)
        Dim lstUsage As New List(Of String)
        If Not String.IsNullOrEmpty(rowSetName) Then
            Dim rptMgr As New ReportManager(mobjWB)
            For Each rptName In rptMgr.GetReportNameList()
                Dim rptDef As ReportDefinition = rptMgr.GetExistingReport(rptName)
                If rptDef IsNot Nothing Then
                    If rptDef.VerticalGroupByColumns IsNot Nothing AndAlso rptDef.VerticalGroupByColumns.Length > 0 Then
                        If Not String.IsNullOrEmpty(rptDef.VerticalGroupByColumns(0).Name) Then
                            If rptDef.VerticalGroupByColumns(0).Name = rowSetName Then
                                lstUsage.Add(rptName)
                            End If
                        End If
                    End If
                End If
            Next
        End If
        Return lstUsage
    End Function
End Class
