''' <summary>
''' Represents the ReportManager object.
''' </summary>
Public Class ReportManager

#Region "Private Member Data"
    ''' <summary> The private members that store the property values. </summary>
    Private mobjWB As Object 'workbook
#End Region
#Region "Constructor - New"

    ''' <summary>
    ''' Constructor for the report manager. Takes in the workbook we are working with.
    ''' </summary>
    ''' <param name="workbook">The workbook - i.e. usually Excel.ActiveWorkbook.</param>
    Public Sub New(workbook As Object)
        ' Every new manager imports matching definition files straight away, so constructing one
        ' can change both the workbook and files on disk.
        mobjWB = workbook
        ImportFileDefinitionsIntoWorkbook()
    End Sub

    ''' <summary>
    ''' Gets the path from file.
    ''' </summary>
    ''' <param name="fileName">Name of the file.</param>
    ''' <returns>System.String.</returns>
    Private Function GetPathFromFile(fileName As String) As String
        Dim strPath As String = fileName
        ' Mid is 1-based, so a length equal to the 0-based index of the last backslash keeps
        ' everything before it. For example, C:\r\Sales.xlsx gives C:\r.
        strPath = Mid(strPath, 1, strPath.LastIndexOf("\"))
        Return strPath

    End Function
    ''' <summary>
    ''' Gets the file from path.
    ''' </summary>
    ''' <param name="fileName">Name of the file.</param>
    ''' <returns>System.String.</returns>
    Private Function GetFileFromPath(fileName As String) As String
        ' The index plus 2 starts just after the backslash, so C:\r\Sales.xlsx gives Sales.xlsx.
        ' With no backslash, the whole string comes back.
        Return Mid(fileName, fileName.LastIndexOf("\") + 2)
    End Function

    ''' <summary>
    ''' Imports the file definitions into workbook.
    ''' </summary>
    Public Sub ImportFileDefinitionsIntoWorkbook()
        'Temp code to load all report xml files to ease up debugging.
        If mobjWB.FullName.ToString.IndexOf("\") <> -1 Then
            ' Reached only when the full name has a backslash. GetPathFromFile would throw for a
            ' bare name, such as an unsaved workbook's.
            Dim strPath As String = GetPathFromFile(mobjWB.FullName)
            Dim strFile As String = GetFileFromPath(mobjWB.FullName)
            ' Only the text before the first dot is kept, so Sales.xlsx searches for
            ' Sales_report_*.xml.
            strFile = Split(strFile, ".")(0)
            strFile &= "_report_"
            Dim flist() As String = System.IO.Directory.GetFiles(strPath, strFile & "*.xml")
            For Each strXMLFile In flist
                Dim objRD As New ReportDefinition
                objRD.LoadFromFile(strXMLFile)
                ' Sales_report_Monthly.xml becomes report Monthly. The name and id read from the
                ' file are not kept.
                objRD.ID = Nothing
                objRD.Name = Replace(Split(GetFileFromPath(strXMLFile), ".")(0), strFile, "")
                objRD.SaveToWorkbook(mobjWB)
                ' The file is renamed only after a successful save, for example to
                ' Sales_xxxreport_Monthly.xml, so it no longer matches the pattern. An exception
                ' leaves this file and any later ones unrenamed.
                My.Computer.FileSystem.RenameFile(strXMLFile, Replace(GetFileFromPath(strXMLFile), "_report_", "_xxxreport_"))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Returns a new report definition object.
    ''' </summary>
    ''' <param name="reportName">The report name.</param>
    ''' <returns>The new report definition object.</returns>
    ''' <remarks>This report definition object can later be saved
    ''' away using rptdef.SaveToWorkbook()</remarks>
    Public Function GetNewReport(reportName As String) As ReportDefinition
        Dim objRD As New ReportDefinition
        objRD.Name = reportName
        Return objRD
    End Function

    ''' <summary>
    ''' Gets an existing report.
    ''' </summary>
    ''' <param name="reportName">Name of the report.</param>
    ''' <returns>ReportDefinition.</returns>
    ''' <remarks>Report should exist in the workbook. Will raise an error if it does not.</remarks>
    Public Function GetExistingReport(reportName As String) As ReportDefinition
        Dim objRD As New ReportDefinition
        objRD.LoadFromWorkbook(mobjWB, reportName)
        Return objRD
    End Function

    ''' <summary>
    ''' Copies a report as defined by the below parameters.
    ''' </summary>
    ''' <param name="reportNameToCopyFrom">Report name to copy from.</param>
    ''' <param name="reportNameToCopyTo">Report name to copy to.</param>
    ''' <returns>ReportDefinition.</returns>
    ''' <remarks>This function gets the report to be copied. Changes it's id and its name
    ''' and returns the object. It's the responsibility of the client to save this object away
    ''' which automatically assigns an id.</remarks>
    Public Function CopyReport(reportNameToCopyFrom As String, reportNameToCopyTo As String) As ReportDefinition
        ' The target is checked first, so when both names are wrong the already-exists error wins.
        If DoesReportExist(reportNameToCopyTo) Then Throw New Exception(reportNameToCopyTo & LangResource.GetResValue("DALBENO_REPORTMANAGER_COPYREPORT_ALREADY_EXISTS", " already exists"))
        If DoesReportExist(reportNameToCopyFrom) = False Then Throw New Exception(reportNameToCopyFrom & LangResource.GetResValue("DALBENO_REPORTMANAGER_COPYREPORT_DOESNT_EXIST", " doesn't exist"))

        Dim rptDefnFrom As ReportDefinition = GetExistingReport(reportNameToCopyFrom)
        ' Nothing is written here. The copy exists only in memory until it is saved.
        rptDefnFrom.ID = ""
        rptDefnFrom.Name = reportNameToCopyTo
        Return rptDefnFrom
    End Function

    ''' <summary>
    ''' Deletes a report as defined by the below parameters.
    ''' </summary>
    ''' <param name="reportName">Name of the report.</param>
    ''' <remarks>This function gets the report to be deleted. checks if it exists in the first place
    ''' and then deletes itself.</remarks>
    Public Sub DeleteReport(reportName As String)
        If DoesReportExist(reportName) = False Then Throw New Exception(reportName & LangResource.GetResValue("DALBENO_REPORTMANAGER_DELETEREPORT_DOESNT_EXIST", " doesn't exist"))
        ' The key is the report GUID, a bar and the name. GetReportNameList finds reports by an id
        ' starting with the same GUID, so the two must agree.
        Dim cxmlPart = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(mobjWB, "b1bebbbb-a07c-4791-a7eb-1df0307fd73c|" & reportName)
        cxmlPart.Delete()
    End Sub

    ''' <summary>
    ''' Does Report exist?
    ''' </summary>
    ''' <param name="reportName">Name of the report.</param>
    ''' <returns>True or false.</returns>
    Public Function DoesReportExist(reportName As String) As Boolean
        Dim lstReports = GetReportNameList()
        For Each strReport In lstReports
            ' The match ignores case, so Sales and SALES are the same report.
            If strReport.ToUpper = reportName.ToUpper Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Gets the report name list.
    ''' </summary>
    ''' <returns>List(Of String).</returns>
    Public Function GetReportNameList() As List(Of String)
        Dim xmlDoc = Nothing
        Dim reportNames As New List(Of String)
        For i = 1 To mobjWB.CustomXMLParts.Count
            xmlDoc = mobjWB.CustomXMLParts(i)
            If xmlDoc.DocumentElement.Attributes.Count > 0 Then
                For j = 1 To xmlDoc.DocumentElement.Attributes.Count
                    If xmlDoc.DocumentElement.Attributes(j).BaseName.ToString.ToUpper = "ID" Then
                        If xmlDoc.DocumentElement.Attributes(j).Text.ToString.ToUpper Like "b1bebbbb-a07c-4791-a7eb-1df0307fd73c".ToUpper & "*" Then
                            For k = 1 To xmlDoc.DocumentElement.Attributes.Count
                                If xmlDoc.DocumentElement.Attributes(k).BaseName.ToString.ToUpper = "NAME" Then
                                    reportNames.Add(xmlDoc.DocumentElement.Attributes(k).Text)
                                End If
                            Next
                            ' Stops at the first ID attribute that marks a report. A part without
                            ' one contributes no name.
                            Exit For
                        End If
                    End If
                Next
            End If
        Next
        Return reportNames
    End Function
#End Region
End Class
