Option Strict Off
Option Explicit On

''' <summary>
''' Checks for the publishing components and a distribution folder, refreshes the workbook, groups
''' its sheets by publishing directive and publishes each group.
''' </summary>
Friend Class CDistributer
	
	Const PUBLISHING_DLL As String = "Evdavia.NET.Publishing.dll"
	Const PUBLISHINGENGINE_DLL As String = "Evdavia.NET.PublishingEngine.dll"
	Const GENIEENGINE_DLL As String = "ALXLBIRNDR.dll"
	
	Private Function GetBIGeneratorFolder() As String
		' Recomputed on every call, so the environment variable is read again each time.
		GetBIGeneratorFolder = WrapPath(CStr(MapBlank(Environ("CommonProgramFiles"), "C:\Program Files\Common Files"))) & "SIGenerator\"
	End Function
	
	Private Function GetDistributionFolder() As String
		' Built from the session's "Conn" item, so a missing item fails here rather than returning
		' an empty folder.
		GetDistributionFolder = WrapPath(StripPathFromFile(CStr(GSesh.Item("Conn")))) & "Distribution\"
	End Function
	
	''' <summary>
	''' Returns silently, without raising or logging, when the component folder, any of the three
	''' DLLs or the distribution folder is absent.
	''' </summary>
	Public Sub Distribute(ByVal TheBook As Object)
		
		' Check likely locations for the files that do the distributing
		If Dir(GetBIGeneratorFolder(), vbDirectory) <= "" Then Exit Sub
		If Not DoesFileExist(GetBIGeneratorFolder() & PUBLISHING_DLL, False) Then Exit Sub
		If Not DoesFileExist(GetBIGeneratorFolder() & PUBLISHINGENGINE_DLL, False) Then Exit Sub
		If Not DoesFileExist(GetBIGeneratorFolder() & GENIEENGINE_DLL, False) Then Exit Sub
		
		' Making decisions about whether to distribute based on if this directory
		'   is present is debateable.
		If Dir(GetDistributionFolder(), vbDirectory) <= "" Then Exit Sub
		
        Dim vResult As Object
        Dim oCOMBridge As Object
        oCOMBridge = COMInteropBridge()

        Dim vDistributionHelper As Object = oCOMBridge.GetObject(GetBIGeneratorFolder() & GENIEENGINE_DLL, _
                                                                 "Evdavia.XLBI.WorkbookDataRefresher", _
                                                                 New Object() {TheBook})
        ' Runs before the AutoDistributeFromScheduledReport check, so the workbook data is
        ' refreshed even when distribution is turned off.
        vDistributionHelper.RefreshWorkbookData()

        Dim oPublishingInfo As Object = oCOMBridge.GetObject(GetBIGeneratorFolder() & PUBLISHING_DLL, _
                                                             "Evdavia.NET.Publishing.WorkbookPublishingInfo", _
                                                             New Object() {TheBook})
        ' Releases the COM references before leaving, as the normal exit at the end does.
        If Not oPublishingInfo.AutoDistributeFromScheduledReport Then
            vDistributionHelper = Nothing
            oCOMBridge = Nothing
            oPublishingInfo = Nothing
            Exit Sub
        End If

        Dim vDirectiveName As Object

        Dim i As Integer
        Dim vItem As Object
        Dim vI As Short
        Dim vII As Short

        'UPGRADE_WARNING: Couldn't resolve default property of object vArray. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim vArray As Object
        Dim blnErrorsOccurred As Boolean
        Dim strDetailedErrors As String

        Dim blnDirectiveFound As Boolean
        'UPGRADE_WARNING: Couldn't resolve default property of object vDirArrays(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Dim vDirArrays As Object
        Dim oEvdaviaPublishingDirective As Object
        Dim oPublisher As Object
        Dim sDirName As String
        Dim CColDirectives As Collection
        Dim vSheet As Object

        blnErrorsOccurred = False
        strDetailedErrors = ""

        ' Builds vArray as a 2 x n array: row 0 holds the directive names and row 1 holds an array
        ' of worksheets for each name. For example, links Sheet1->A, Sheet2->B and Sheet3->A give
        ' (0,0)="A", (1,0)={Sheet1,Sheet3}, (0,1)="B", (1,1)={Sheet2}. Links whose sheet name
        ' matches no worksheet add nothing.
        For i = 0 To oPublishingInfo.PublishingDirectiveLinksCount - 1
            vDirectiveName = oPublishingInfo.GetPublishingDirectiveLink(i)

            For Each vItem In TheBook.Worksheets
                If vDirectiveName.SheetName = vItem.Name Then
                    'UPGRADE_WARNING: IsArray has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
                    If Not IsArray(vArray) Then
                        'UPGRADE_WARNING: Couldn't resolve default property of object vArray. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        ReDim vArray(1, 0)

                        'UPGRADE_WARNING: Couldn't resolve default property of object vArray(0, 0). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        'UPGRADE_WARNING: Couldn't resolve default property of object vDirectiveName.PublishingDirectiveName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        vArray(0, 0) = vDirectiveName.PublishingDirectiveName

                        'UPGRADE_WARNING: Couldn't resolve default property of object vArray(1, 0). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        vArray(1, 0) = New Object() {vItem}
                    Else
                        blnDirectiveFound = False
                        ' Names in row 0 are unique, so at most one column matches.
                        For vII = 0 To UBound(vArray, 2)
                            'UPGRADE_WARNING: Couldn't resolve default property of object vArray(0, vII). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            'UPGRADE_WARNING: Couldn't resolve default property of object vDirectiveName.PublishingDirectiveName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            If vArray(0, vII) = vDirectiveName.PublishingDirectiveName Then
                                blnDirectiveFound = True

                                'UPGRADE_WARNING: Couldn't resolve default property of object vArray(1, vII). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                vDirArrays = vArray(1, vII)
                                ' The sheet array is copied out, grown by one and written back,
                                ' because it is held inside a single vArray element.
                                ReDim Preserve vDirArrays(UBound(vDirArrays) + 1)
                                vDirArrays(UBound(vDirArrays)) = vItem
                                'UPGRADE_WARNING: Couldn't resolve default property of object vArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                                vArray(1, vII) = vDirArrays
                            End If
                        Next vII
                        If Not blnDirectiveFound Then
                            'UPGRADE_WARNING: Couldn't resolve default property of object vArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            ReDim Preserve vArray(1, UBound(vArray, 2) + 1)

                            'UPGRADE_WARNING: Couldn't resolve default property of object vArray(0, UBound(vArray, 2)). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            'UPGRADE_WARNING: Couldn't resolve default property of object vDirectiveName.PublishingDirectiveName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            vArray(0, UBound(vArray, 2)) = vDirectiveName.PublishingDirectiveName

                            'UPGRADE_WARNING: Couldn't resolve default property of object vArray(1, UBound(vArray, 2)). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                            vArray(1, UBound(vArray, 2)) = New Object() {vItem}
                        End If

                    End If
                End If
            Next vItem

        Next i

        CColDirectives = New Collection

        'UPGRADE_WARNING: Couldn't resolve default property of object vArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        If IsArray(vArray) Then
            'UPGRADE_WARNING: Couldn't resolve default property of object vArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
            For vI = LBound(vArray, 2) To UBound(vArray, 2)
                'UPGRADE_WARNING: Couldn't resolve default property of object vArray(0, vI). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                sDirName = GetDistributionFolder() & vArray(0, vI)
                ' A name that already ends in ".rul" is used as is. Otherwise the suffix is added,
                ' so "Weekly" becomes "Weekly.rul".
                If Not sDirName Like "*.rul" Then
                    sDirName = sDirName & ".rul"
                End If
                ' When a directive's rule file is missing, that directive is skipped silently and
                ' its sheets are not published.
                If DoesFileExist(sDirName, False) Then

                    ' Each directive gets its own directive object and publisher, so sheets from
                    ' different groups never share a publish.
                    oEvdaviaPublishingDirective = oCOMBridge.GetObject(GetBIGeneratorFolder() & PUBLISHING_DLL, _
                                                                        "Evdavia.NET.Publishing.PublishingDirective", _
                                                                        New Object() {sDirName})

                    oPublisher = oCOMBridge.GetObject(GetBIGeneratorFolder() & PUBLISHINGENGINE_DLL, _
                                                      "Evdavia.NET.PublishingEngine.Publisher", _
                                                      New Object() {oEvdaviaPublishingDirective})

                    'UPGRADE_WARNING: Couldn't resolve default property of object vArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                    For vII = LBound(vArray(1, vI)) To UBound(vArray(1, vI))
                        'UPGRADE_WARNING: Couldn't resolve default property of object vArray(1, vI)(vII). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                        vSheet = vArray(1, vI)(vII)
                        oPublisher.AddToCOMWorksheetList(vSheet)

                    Next vII
                    ' Errors reported by the publisher do not stop later groups. They are
                    ' collected, separated by blank lines, and logged once after all groups have
                    ' run.
                    oPublisher.PublishCOMWorksheetList()
                    If oPublisher.ErrorsOccurred = True Then
                        blnErrorsOccurred = True
                        strDetailedErrors = strDetailedErrors & vbCrLf & vbCrLf & oPublisher.DetailedErrors
                    End If
                End If
            Next vI
        End If

        ' Nothing is logged when every group publishes without reported errors.
        If blnErrorsOccurred Then
            Call GLOB.Logger.LogMessage("Errors during distribution :" & vbCrLf & vbCrLf & strDetailedErrors)
        End If

        oCOMBridge = Nothing
        vDistributionHelper = Nothing
        vResult = Nothing
        vDirectiveName = Nothing
        oPublisher = Nothing
        oPublishingInfo = Nothing

    End Sub
	
	''' <summary>
	''' Loads the COM bridge. On failure, the load error's description is passed to the keyed error
	''' COM_INTEROP_BRIDGE_LOAD_ERROR, which is then raised.
	''' </summary>
	Private Function COMInteropBridge() As Object
		
		On Error GoTo FailedLoad
		
		If gblnTracing Then
			Call TraceLogMsg("Loading COMInteropBridge: SI.NET4.COM.Bridge", "CALL ROUTINE")
		End If

        Dim oCOMBridge As Object

        oCOMBridge = TryGetObject("SI.NET4.COM.Bridge", True, "CANT_GET_OBJECT")

        COMInteropBridge = oCOMBridge
        oCOMBridge = Nothing
        Exit Function
FailedLoad:
        Dim vDescription As String
        vDescription = Err.Description
        Call GLOB.AXLentAdmin.Errors.Item("COM_INTEROP_BRIDGE_LOAD_ERROR").RaiseMe(vDescription)
    End Function
End Class
