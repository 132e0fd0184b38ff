' Holds the ProgIDs, DLL file names and display captions of the add-in components the application
' loads, along with small helpers that choose among them at run time. GetCOMBridgeClassID picks
' one of two bridge ProgIDs by a feature flag. Get3rdPartyAddIns reads add-in descriptions from
' .ad3 INI files in the application folder. GetGeneratorAlias picks a display name for the report
' generator by product, and IsExcelGeneratorInstalled looks for the generator add-in's registry
' entry. None of the helpers keeps state between calls.
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Reflection

Module modAddInCLSIDs
     
    ''' <summary>
    ''' Each group of three constants gives the ProgID used to create a component, the DLL that
    ''' holds it and the caption shown for it.
    ''' </summary>
    Public Const CLSID_JOIN_TOOL As String = "GALVALIO.CJoinTool"
    Public Const CLSID_JOIN_TOOL_DLL As String = "GALVALIO.DLL"
    Public Const CLSID_JOIN_TOOL_DESC As String = "Evdavia Graphical Join Tool"

    Public Const CLSID_SP_TOOL As String = "GALVALIO.CStoredProc"
    Public Const CLSID_SP_TOOL_DLL As String = "GALVALIO.DLL"
    Public Const CLSID_SP_TOOL_DESC As String = "Evdavia Stored Procedure Wizard"

    Public Const CLSID_DIMENSION_TOOL As String = "GALVALIO.CDimension"
    Public Const CLSID_DIMENSION_TOOL_DLL As String = "GALVALIO.DLL"
    Public Const CLSID_DIMENSION_TOOL_DESC As String = "Evdavia Dimension Wizard"

    Public Const CLSID_PVDB_TOOL As String = "PLPLUGD.CPVDB"
    Public Const CLSID_PVDB_TOOL_DLL As String = "PLPLUGD.DLL"
    Public Const CLSID_PVDB_TOOL_DESC As String = "Pevasive.SQL DB Manager"

    Public Const CLSID_SYSVAR_TOOL As String = "PLPLUGD.CSystemVariable"
    Public Const CLSID_SYSVAR_TOOL_DLL As String = "PLPLUGD.DLL"
    Public Const CLSID_SYSVAR_TOOL_DESC As String = "System Variable Library"

    Public Const CLSID_IMPORTEXPORT_TOOL As String = "OBVOLOR.PLREPOUT"
    Public Const CLSID_IMPORTEXPORT_TOOL_DLL As String = "OBVOLOR.DLL"
    Public Const CLSID_IMPORTEXPORT_TOOL_DESC As String = "Evdavia Import/Export Module"

    Public Const CLSID_PVSSRV_TOOL As String = "PLPVSSRV.CPVSServer"
    Public Const CLSID_PVSSRV_TOOL_DLL As String = "PLPVSSRV.DLL"
    Public Const CLSID_PVSSRV_TOOL_DESC As String = "Evdavia Wrapper for Pervasive SQL Components"


    Public Const CLSID_PLPLUGE_TOOL As String = "PLPLUGE.CDrillDown"
    Public Const CLSID_PLPLUGE_TOOL_DLL As String = "PLPLUGE.DLL"
    Public Const CLSID_PLPLUGE_TOOL_DESC As String = "Evdavia Drill Down Core Component"

    Public Const CLSID_PLDRILL_TOOL As String = "PLDRILL.Connect"
    Public Const CLSID_PLDRILL_TOOL_DLL As String = "PLDRILL.DLL"
    Public Const CLSID_PLDRILL_TOOL_DESC As String = "Evdavia Report Tools Add-In for Microsoft Excel"

    Public Const CLSID_DATEDIM_TOOL As String = "DateDimensionBuilder.ALDateDimensionModeller"
    Public Const CLSID_DATEDIM_TOOL_DLL As String = "DateDimensionBuilder.dll"
    Public Const CLSID_DATEDIM_TOOL_DESC As String = "Date Dimension Creation Tool"

    Public Const CLSID_SCHEDULER_TOOL As String = "EvdaviaScheduler.ALSchedulerModeller"
    Public Const CLSID_SCHEDULER_TOOL_DLL As String = "EvdaviaScheduler.dll"
    Public Const CLSID_SCHEDULER_TOOL_DESC As String = "Report Scheduler Tool"

    Public Const CLSID_WAREHOUSE_MAPPING_TOOL As String = "AlWareHouse.MappingTool"
    Public Const CLSID_WAREHOUSE_MAPPING_TOOL_DLL As String = "AlWareHouse.dll"
    Public Const CLSID_WAREHOUSE_MAPPING_TOOL_DESC As String = "Evdavia Warehouse Account Mapping Tool"

    Public Const CLSID_WAREHOUSE_TOOLBOX As String = "AlWareHouse.Toolbox"
    Public Const CLSID_WAREHOUSE_TOOLBOX_DLL As String = "AlWareHouse.dll"
    Public Const CLSID_WAREHOUSE_TOOLBOX_DESC As String = "Evdavia Warehouse Toolbox"

    ''' <summary>
    ''' The bridge ProgIDs have no DLL or caption constants; GetCOMBridgeClassID chooses between
    ''' these two.
    ''' </summary>
    Public Const CLSID_COM_BRIDGE As String = "SI.NET4.COM.Bridge"
    Public Const CLSID_COM45_BRIDGE As String = "SI.NET45.COM.Bridge"

    Function GetCOMBridgeClassID() As String
        ' Feature 51 selects the second bridge; without it the first is returned.
        If modFeatureSuport.FeatureSupported(51) Then
            Return CLSID_COM45_BRIDGE
        Else
            Return CLSID_COM_BRIDGE
        End If
    End Function

    ''' <summary>
    ''' Returns a two-column array with one row per .ad3 file, holding the DLL entry in column 0 and
    ''' the caption in column 1. For example, if the second of three files has no DLL entry, row 1
    ''' stays empty while rows 0 and 2 are filled, so callers must skip empty rows.
    ''' </summary>
    Function Get3rdPartyAddIns()
        Dim arrFiles As Object
        Dim arrAddIns As Object
        Dim colAddIns As Collection
        Dim lngIndex As Integer
        Dim strKey As String
        Dim strCaption As String
        Dim lngCount As Integer


        ' Only the application's own folder is searched, not its subfolders.
        arrFiles = Directory.GetFiles(WrapPath(My.Application.Info.DirectoryPath), "*.ad3")

        If IsArray(arrFiles) Then
            lngCount = UBound(arrFiles) - LBound(arrFiles) + 1
            ReDim arrAddIns(UBound(arrFiles), 1)

            For lngIndex = LBound(arrFiles) To UBound(arrFiles)
                If gblnTracing Then TraceLogMsg("3rd Party Add-In : " & arrFiles(lngIndex), "CALL ROUTINE")
                If DoesFileExist(arrFiles(lngIndex), False) Then
                    If gblnTracing Then TraceLogMsg("3rd Party Add-In : " & arrFiles(lngIndex) & " : " & " exists", "CALL ROUTINE")

                    ' Each .ad3 file is read as an INI file: the DLL key under the ADDIN section
                    ' names the component and NAME gives its caption, and the DLL value doubles as
                    ' the caption when NAME is blank.
                    strKey = GetINIString("ADDIN", "DLL", arrFiles(lngIndex))
                    strCaption = MapBlank(GetINIString("ADDIN", "NAME", arrFiles(lngIndex)), strKey)
                    If strKey > "" Then
                        arrAddIns(lngIndex, 0) = strKey
                        arrAddIns(lngIndex, 1) = strCaption
                    End If
                End If
            Next

            Get3rdPartyAddIns = arrAddIns
        Else
            If gblnTracing Then TraceLogMsg("No 3rd Party Add-In files (*.AD3) in Application path", "CALL ROUTINE")
        End If
    End Function

    Public Function GetGeneratorAlias() As String
        ' The alias comes from the integrator object for the BI core; otherwise it comes from GLL,
        ' with the resource key chosen by IsAllarixBI.
        If IsBICore() Then
            GetGeneratorAlias = GIntegrator.GeneratorAlias
        ElseIf IsAllarixBI() Then
            GetGeneratorAlias = GLL("OBJ_REPORT_DESIGNER", Nothing)
        Else
            GetGeneratorAlias = GLL("OBJ_EXCEL_GENIE", Nothing)
        End If
    End Function

    Public Function IsExcelGeneratorInstalled() As Boolean
        Dim strTemp As String

        ' Any error raised during the registry reads is caught below and reported as not
        ' installed.
        On Error GoTo IsExcelGeneratorInstalled_Error

        ' The per-user key is checked first and the machine-wide key only when that read fails;
        ' whether a read succeeds decides the result, not the Manifest value placed in strTemp.
        If GetKeyValue(HKEY_CURRENT_USER, "Software\Microsoft\Office\Excel\Addins\SIGenerator", "Manifest", strTemp, False) Then
            IsExcelGeneratorInstalled = True
        Else
            If GetKeyValue(HKEY_LOCAL_MACHINE, "Software\Microsoft\Office\Excel\Addins\SIGenerator", "Manifest", strTemp, False) Then
                IsExcelGeneratorInstalled = True
            Else
                IsExcelGeneratorInstalled = False
            End If
        End If

        Exit Function

' The error is traced when tracing is on and then cleared, so callers see only False.
IsExcelGeneratorInstalled_Error:

        IsExcelGeneratorInstalled = False
        If gblnTracing Then TraceLogMsg("Error attempting to check for BI Tools Installed: " & Err.Description, "CALL ROUTINE")
        Err.Clear()

    End Function

End Module
