' Imports report definition files through ObvoLor.PLRepOut. ImportEvdaviaReport imports one file
' with settings read from GSesh and turns failures into application errors, treating
' missing-member errors as an outdated import module. BulkImportUpdateReports scans the subfolders
' of a path for .al_ files, reads each file's report code, skips codes that already name a report,
' and imports the rest against a default connection. Both need the shared GSesh, GData and GLOB
' objects set up first.
Option Strict Off
Option Explicit On
Imports PLLIB
Imports ADODB
Imports bicore.modCommonExtensions
Imports bicore.modCommonExtensionsIII
Imports ObvoLor

Module modImport

    Public Enum eBulkImportAction As Integer
        eImportedReports = 1
        eNoImportReportsExist
        eNoNewImportReportsExist
    End Enum

    Public Sub ImportEvdaviaReport(Optional ByVal ConnID As Integer = -1 _
   , Optional ByVal ConnName As String = "", _
    Optional ByVal ConnTypName As String = "", _
    Optional ByVal ImportFile As String = "", Optional ByVal TargetFolder As String = "", _
    Optional ByVal RunUnAttended As Boolean = False _
    , Optional ByVal UniqueReportCodeToSkip As String = "", _
    Optional ByVal NameReportByImportFileName As Boolean = False)
        Dim ImpOut As ObvoLor.PLRepOut
        Dim stMessage As String
        Dim stSource As String
        Dim lError As Integer
        ' Comparing with "" is true for any non-empty code, so a blank code skips the lookup, and
        ' a code that already has reports ends the call before any import object is made.
        If UniqueReportCodeToSkip > "" Then
            If GetReportCount(UniqueReportCodeToSkip) > 0 Then
                Exit Sub
            End If
        End If
        ImpOut = New ObvoLor.PLRepOut
        Dim userInterrupt As Boolean

        With ImpOut
            ' A truthy SQLSVD setting makes PLRepOut use SVDConn; otherwise it shares the open
            ' GData connection, which is cleared at the end.
            If GSesh("SQLSVD") Then
                .ConnectionString = SVDConn
            Else
                .Connection = GData.Connection
            End If
            If FeatureSupported(eFeature.eImportOutputAPI) Then
                ' Errors are deferred so that property sets an older PLRepOut lacks do not stop
                ' the call, and error 438 left by them is then reported as an outdated module.
                On Error Resume Next
                .DefaultCubeFilePath = GSesh("DefaultCubeFilePath")
                If NameReportByImportFileName Then

                    ' Drops both suffixes from the stripped file name, so Sales.al_ forces the
                    ' report name Sales.
                    .ForceImportName = Replace(Replace(StripFileFromPath(ImportFile), ".al_", ""), ".el_", "")

                End If
                If (Err.Number = 438) Then
                    ' Trapping is switched off before raising, so the error leaves this procedure
                    ' instead of being swallowed by Resume Next.
                    On Error GoTo 0
                    GLOB.AXLentAdmin.Errors("IMP_OUT_MODULE_OUTDATED").RaiseMe()
                End If
                On Error Resume Next

                If IsBICore() Then
                    TrySetResourceCollection(ImpOut, CStringResfactory.jalleLixCoreDLLModule.ePLINOOUT)
                End If
                .OLAPMode = (eLaunchMode = eRunMode.eOLAP)
                .ETLMode = (eLaunchMode = eRunMode.eETL)

                ' EXPAND.EXE is appended directly to UpdateRepositoryPath, so that setting must
                ' already end in a path separator.
                .ImportReport(ConnID, GSesh("DefaultTemplatePath"), _
                ConnName, _
                ConnTypName, _
                ImportFile, TargetFolder _
                , RunUnAttended, _
                    GSesh.Item("UpdateRepositoryPath") & "EXPAND.EXE", 0 _
           , GSesh.Item("CompanyName"), GSesh.Item("AbsolutePathing"))
            Else
                On Error Resume Next
                .ImportReport(ConnID, GSesh("DefaultTemplatePath"), _
                ConnName, _
                ConnTypName, _
                ImportFile, TargetFolder _
                , RunUnAttended, _
                    GSesh.Item("UpdateRepositoryPath") & "EXPAND.EXE", 0 _
           , GSesh.Item("CompanyName"), GSesh.Item("AbsolutePathing"))
            End If

            ' Saves and pushes the error, then raises the outdated-module error for 450 or lets
            ' PopError raise and clear it; either raise exits before the connection is released.
            If Err.Number Then
                With Err
                    stMessage = Err.Description
                    lError = Err.Number
                    stSource = .Source
                    modCommonExtensions.PushError(lError, stSource, stMessage, "", "")
                    If (lError = 450) Then
                        On Error GoTo 0
                        GLOB.AXLentAdmin.Errors("IMP_OUT_MODULE_OUTDATED").RaiseMe()
                    Else
                        On Error GoTo 0
                        modCommonExtensions.PopError(CError.RaiseActions.eRaiseAndClear)

                    End If
                    On Error GoTo 0
                End With
            Else
                On Error GoTo 0
            End If
            .Connection = Nothing
        End With
        ImpOut = Nothing
    End Sub


    ''' <summary>
    ''' Returns eImportedReports when at least one file was imported, eNoNewImportReportsExist when
    ''' files were found but none imported, and eNoImportReportsExist when no file was found or
    ''' ImportPath is not a folder.
    ''' </summary>
    Public Function BulkImportUpdateReports(ImportPath As String) As eBulkImportAction
        Dim Fdet
        Dim ExistInd As Boolean
        Dim PeriodConceptInd As Boolean
        Dim Ent As String = ""
        Dim ImportedReportCount As Integer = 0
        Dim oPLLIB As ApplicationBICore = New ApplicationBICore()
        Dim IImportPath As String
        Dim RepCode As String
        Dim TimeStamp As Date
        Dim UpAppPath As String
        Dim Fol
        Dim Fil
        Dim RepPath As String
        Dim i As Object
        Dim j As Object
        Dim REP As ReportBICore

        Dim FoundNewReports As Boolean
        Dim NoNewReportsExist As Boolean
        Dim SrcSett As String
        Dim DefaultConn As String


        ' The integrated connection is tried only when the integrator supports it, then the
        ' auto-connect one; with neither, the call raises before any scanning.
        If IsBICore() Then
            If Not (GIntegrator Is Nothing) Then
                If GIntegrator.FeatureSupport.UsesIntegratedDatabaseConnection Then
                    DefaultConn = Trim(MapNull(GData.GetDataValue("select top 1 name from connection_info WHERE extra_2_int = -1"), ""))
                End If
            End If
        End If
        ' DefaultConn starts as Nothing, which VB treats as equal to "", so the fallback query
        ' also runs when the integrated lookup was skipped.
        If DefaultConn = "" Then
            DefaultConn = Trim(MapNull(GData.GetDataValue("select top 1 name from connection_info WHERE is_pvs_auto_connect = -1"), ""))
        End If

        If DefaultConn = "" Then
            GLOB.AXLentAdmin.Errors("NO_AUTOCONNECT_CONNECTION_EXISTS").RaiseMe()
        End If

        Dim OlapStartSupport As Boolean
        Dim LastInmportDate As Object
        LastInmportDate = GetLastNewReportImportDate()

        IImportPath = ImportPath

        Dim DR As String
        Dim imp As ObvoLor.PLRepOut


        Dim ImportFullPath As String
        Dim ImportReportFileExistsInd As Boolean

        If Dir(IImportPath, FileAttribute.Directory) > "" Then

            Fol = GetFolders(WrapPath(IImportPath))
            If IsArray(Fol) Then
                ' Fol is reused as its own loop variable, but the array is read once at loop
                ' start, so every folder is visited; files lying directly in ImportPath are not
                ' scanned.
                For Each Fol In Fol
                    Fil = GetFileList(WrapPath(IImportPath) & Fol & ("\*.al_"))
                    If IsArray(Fil) Then

                        For Each Fil In Fil
                            ImportReportFileExistsInd = False

                            ' This is set on every file found and never reset, so it means at
                            ' least one import file was seen.
                            NoNewReportsExist = True
                            RepPath = WrapPath(IImportPath) & Fol & "\" & Fil
                            RepCode = Replace(Fil, ".al_", "", , , vbTextCompare)
                            imp = New ObvoLor.PLRepOut
                            If IsBICore() Then
                                TrySetResourceCollection(imp, CStringResfactory.jalleLixCoreDLLModule.ePLINOOUT)
                            End If
                            Fdet = imp.GetReportImportFileDetails(RepPath, GSesh.Item("UpdateRepositoryPath") & "EXPAND.EXE")
                            ' The code taken from the file name is replaced by the first element
                            ' of the file details, and that code decides duplicates.
                            RepCode = Fdet(0)
                            TimeStamp = FileDateTime(RepPath)
                            ImportReportFileExistsInd = True
                            If ImportReportFileExistsInd Then


                                ' A code equal to the name of any report from Reports(-1, False)
                                ' clears the flag and skips the file.
                                For Each REP In oPLLIB.Reports(-1, False)
                                    If RepCode = REP.Name Then
                                        ImportReportFileExistsInd = False
                                        Exit For
                                    End If
                                Next
                            End If
                            If ImportReportFileExistsInd Then
                                ExistInd = False
                                ' A file in the Multi Company Consolidation folder is imported
                                ' against Ent when that is non-empty, and ExistInd keeps the
                                ' default import below from running for it as well.
                                If IsAllarixBI() Then
                                    If Ent <> "" Then
                                        If Fol = "Multi Company Consolidation" Then
                                            oPLLIB.MetaDataTool.ImportReport(RepPath, Ent, Fol)
                                            ExistInd = True
                                            ImportedReportCount = ImportedReportCount + 1
                                        End If
                                    End If
                                End If

                                If Not ExistInd Then
                                    oPLLIB.MetaDataTool.ImportReport(RepPath, DefaultConn, Fol)
                                    ImportedReportCount = ImportedReportCount + 1
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End If

        oPLLIB = Nothing

        ' The last-import date changes only when something was imported. For example, three files
        ' whose codes all exist give a count of 0 with NoNewReportsExist True, so the result is
        ' eNoNewImportReportsExist.
        If ImportedReportCount > 0 Then
            SetLastNewReportImportDate()
            BulkImportUpdateReports = eBulkImportAction.eImportedReports
        ElseIf NoNewReportsExist Then
            BulkImportUpdateReports = eBulkImportAction.eNoNewImportReportsExist
        Else
            BulkImportUpdateReports = eBulkImportAction.eNoImportReportsExist
        End If

    End Function

End Module
