' Builds the list of custom method names that the root object exposes through ICustomMethods,
' choosing entries from the launch mode, edition checks, licence state and session flags read
' through GSesh. Each entry is appended in turn with AddToArray, so the order of the calls below
' fixes the order of the returned names. "Divider" entries are appended just before the group they
' separate. One block is chosen by launch mode, then a shared tail adds security, connection,
' scheduler, tenant and locale entries for every mode.
Imports Microsoft.VisualBasic.PowerPacks


Partial Public Class CXLentRoot
    Implements PLLIB.IBrowsable,
                      PLLIB.IAddChildren,
                      PLLIB.IEditable,
                      PLLIB.IDisplay,
                      PLLIB.ICustomMethods,
                      PLLIB.IPasteInto,
                      PLLIB.IMessageBoard,
                      PLLIB.IPermissionCheck,
                      PLLIB.ISnapChooseIcon,
                      PLLIB.ISignalUI

    ''' <summary>
    ''' Rebuilds the list on every read and nothing is cached, so a change to a session flag or
    ''' licence state shows up on the next read.
    ''' </summary>
    Public ReadOnly Property MethodCallList As Object Implements PLLIB.ICustomMethods.MethodCallList
        Get
            ' An unassigned Object starts as Nothing; AddToArray receives that value on its first
            ' call.
            Dim lstMethods As Object

            ' Only admin, client, OLAP and ETL modes get a mode-specific block; any other mode
            ' goes straight to the shared tail.
            If eLaunchMode = eRunMode.eAdmin Then

                If ShowSecurityManager() Then lstMethods = AddToArray(lstMethods, "SecurityManager")
                ' VB's Or and And do not short-circuit, so every edition function in this ten-term
                ' exclusion is called each time, even when an earlier term is already True.
                If Not (GblnPastelLowVer Or
                    GblnPastelHighVer Or
                    IsCalvefenVisionBIProduct() Or
                    IsVIPBIProduct() Or
                    IsPastelAuditorBIProduct() Or
                    IsPastel2009BIProduct() Or
                    IsPastelXpress2009BIProduct() Or
                    IsPastelV11BIProduct() Or
                    IsPastelXpressV11BIProduct() Or
                    IsEvdaviaWGE()) And
                    ProductUsesEvdaviaUpdateSystem() Then lstMethods = AddToArray(lstMethods, "UpdateLibs")

                ' UpdateMetabase is unconditional here, so an admin list always holds at least one
                ' entry.
                lstMethods = AddToArray(lstMethods, "UpdateMetabase")

                If Not (GblnPastelLowVer Or
                     GblnPastelHighVer Or
                     IsCalvefenVisionBIProduct() Or
                     IsVIPBIProduct() Or
                     IsPastelAuditorBIProduct() Or
                     IsPastel2009BIProduct() Or
                     IsPastelXpress2009BIProduct() Or
                    IsPastelV11BIProduct() Or
                    IsPastelXpressV11BIProduct() Or
                    IsEvdaviaWGE()) And
                         ProductUsesEvdaviaUpdateSystem() Then lstMethods = AddToArray(lstMethods, "CheckClientLibs")

                ' Three separate FeatureIncludeCommunity tests keep the divider, proxy and
                ' download entries together; the download centre is further dropped when
                ' gblnSageBICVer is set.
                If FeatureIncludeCommunity() Then lstMethods = AddToArray(lstMethods, "Divider1a")

                If FeatureIncludeCommunity() Then lstMethods = AddToArray(lstMethods, "SetProxy")

                If FeatureIncludeCommunity() Then
                    If Not gblnSageBICVer Then lstMethods = AddToArray(lstMethods, "CommunityDownloadCentre")
                End If

                ' Serialise uses the same edition exclusion as UpdateLibs, but gates on the
                ' serialisation system rather than the update system.
                If Not (GblnPastelLowVer Or
                       GblnPastelHighVer Or
                       IsCalvefenVisionBIProduct() Or
                       IsVIPBIProduct() Or
                       IsPastelAuditorBIProduct() Or
                       IsPastel2009BIProduct() Or
                       IsPastelXpress2009BIProduct() Or
                       IsPastelV11BIProduct() Or
                       IsPastelXpressV11BIProduct() Or
                    IsEvdaviaWGE()) And
                         ProductUsesEvdaviaSerialisationSystem() Then lstMethods = AddToArray(lstMethods, "Serialise")

                ' The renderer and log-file entries follow unconditionally, each group led by its
                ' own divider.
                lstMethods = AddToArray(lstMethods, "Divider2a")

                lstMethods = AddToArray(lstMethods, "ConfigRenderer")

                lstMethods = AddToArray(lstMethods, "Divider3a")

                lstMethods = AddToArray(lstMethods, "OpenLogFile")

                lstMethods = AddToArray(lstMethods, "KillLogFile")

                If ShowHandShakePinGenerator Then lstMethods = AddToArray(lstMethods, "Divider4a")
                If ShowHandShakePinGenerator Then lstMethods = AddToArray(lstMethods, "AuthoriseRemoteReportImport")
                ' The session flag alone can enable the two transform entries, so they may follow
                ' KillLogFile without Divider4a before them.
                If CBool(Me.ShowHandShakePinGenerator Or GSesh("GenerateContainerTransforms")) Then lstMethods = AddToArray(lstMethods, "GenerateContainerTransform")
                If CBool(Me.ShowHandShakePinGenerator Or GSesh("GenerateContainerTransforms")) Then lstMethods = AddToArray(lstMethods, "GenerateContainerTransformEncrypt")

                ' MetabaseQuery is offered for a master licence level, or whenever the code runs
                ' inside the IDE.
                If IsIn(New Object() {eLicenseLevel.eMaster}, GSesh("LicenseLevel")) Or
                    RunningInIDE() Then

                    lstMethods = AddToArray(lstMethods, "MetabaseQuery")

                End If

                lstMethods = AddToArray(lstMethods, "ShowSysVars")

                ' Each ETL or OLAP pair tests the same session flag twice, so its divider and tool
                ' always appear together.
                If CBool(GSesh("IsETLOn")) Then lstMethods = AddToArray(lstMethods, "Divider4b")
                If CBool(GSesh("IsETLOn")) Then lstMethods = AddToArray(lstMethods, "ETLManager")

                If CBool(GSesh("IsOLAPOn")) Then lstMethods = AddToArray(lstMethods, "Divider4c")
                If CBool(GSesh("IsOLAPOn")) Then lstMethods = AddToArray(lstMethods, "OLAPManager")

                If FeatureIncludeDirectQuery() Then lstMethods = AddToArray(lstMethods, "Divider4d")

                If FeatureIncludeDirectQuery() Then lstMethods = AddToArray(lstMethods, "LaunchDirectQuery")


            ElseIf eLaunchMode = eRunMode.eClient Then

                ' Client mode always adds UnlockExcel, SwitchOutputMode, ToggleShowHiddenReports
                ' and ShowSysVars after the optional security manager.
                If ShowSecurityManager() Then lstMethods = AddToArray(lstMethods, "SecurityManager")

                lstMethods = AddToArray(lstMethods, "UnlockExcel")

                lstMethods = AddToArray(lstMethods, "SwitchOutputMode")

                lstMethods = AddToArray(lstMethods, "ToggleShowHiddenReports")

                lstMethods = AddToArray(lstMethods, "ShowSysVars")

                ' Community entries in client mode need both the community feature and security
                ' switched off.
                If FeatureIncludeCommunity() Then
                    If Not GSesh("IsSecurityOn") Then
                        lstMethods = AddToArray(lstMethods, "Divider1")

                        lstMethods = AddToArray(lstMethods, "SetProxy")

                        If Not gblnSageBICVer Then lstMethods = AddToArray(lstMethods, "CommunityDownloadCentre")

                        If Not (GblnPastelLowVer Or
                       GblnPastelHighVer Or
                       IsCalvefenVisionBIProduct() Or
                       IsVIPBIProduct() Or
                       IsPastelAuditorBIProduct() Or
                       IsPastel2009BIProduct() Or
                       IsPastelXpress2009BIProduct() Or
                       IsPastelV11BIProduct() Or
                       IsPastelXpressV11BIProduct() Or
                            IsEvdaviaWGE()) And
                         ProductUsesEvdaviaSerialisationSystem() Then lstMethods = AddToArray(lstMethods, "Serialise")
                    End If
                End If

                ' UpdateLibs sits outside the community block, so a client can get it even when
                ' security is on.
                If Not (GblnPastelLowVer Or
                   GblnPastelHighVer Or
                    IsCalvefenVisionBIProduct() Or
                   IsVIPBIProduct() Or
                   IsPastelAuditorBIProduct() Or
                   IsPastel2009BIProduct() Or
                   IsPastelXpress2009BIProduct() Or
                   IsPastelV11BIProduct() Or
                   IsPastelXpressV11BIProduct() Or
                    IsEvdaviaWGE()) And
                ProductUsesEvdaviaUpdateSystem() Then lstMethods = AddToArray(lstMethods, "UpdateLibs")

                ' The import group opens when security is off, or for any of the four listed
                ' editions regardless of security.
                If Not GSesh("IsSecurityOn") Or
                        IsCalvefenVisionBIProduct() Or
                        IsVIPBIProduct() Or
                        IsAllarixBI() Or
                        IsBICore() Then
                    ' And binds tighter than Or, so this reads as (not in free trial And not
                    ' limited-free And not viewer-only) Or import-report trialing supported.
                    If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() And Not IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed() Or
                          DoesProductSupportTrialingOfFeature(eTrialableFeautures.eImportReport) Then
                        ' Under IsBICore, ImportReport also needs integrator support, while
                        ' BulkImportOrUpdateReports does not.
                        If IsBICore() Then
                            If GIntegrator.FeatureSupport.ImportingReports Then
                                lstMethods = AddToArray(lstMethods, "ImportReport")
                            End If
                        Else
                            lstMethods = AddToArray(lstMethods, "ImportReport")
                        End If
                        If IsBICore() Then lstMethods = AddToArray(lstMethods, "BulkImportOrUpdateReports")
                    End If

                    ' AllarixBI gets bulk import without the licence test above.
                    If IsAllarixBI() Then lstMethods = AddToArray(lstMethods, "BulkImportOrUpdateReports")

                End If

                ' Divider2 and both compression entries end every client list unconditionally.
                lstMethods = AddToArray(lstMethods, "Divider2")

                lstMethods = AddToArray(lstMethods, "CompressXLFile")

                lstMethods = AddToArray(lstMethods, "UnCompressXLFile")

            ElseIf eLaunchMode = eRunMode.eOLAP Or
                   eLaunchMode = eRunMode.eETL Then


                ' OLAP and ETL share this block; only ETL gets SwitchOutputMode.
                If eLaunchMode = eRunMode.eETL Then lstMethods = AddToArray(lstMethods, "SwitchOutputMode")

                lstMethods = AddToArray(lstMethods, "ShowSysVars")

                ' Here the community-style entries are gated by Not IsAllarixBI instead of
                ' FeatureIncludeCommunity, and Serialise and UpdateLibs skip the update and
                ' serialisation system checks used in the other modes.
                If Not IsAllarixBI() Then
                    If Not GSesh("IsSecurityOn") Then
                        lstMethods = AddToArray(lstMethods, "Divider1")

                        lstMethods = AddToArray(lstMethods, "SetProxy")

                        If Not gblnSageBICVer Then lstMethods = AddToArray(lstMethods, "CommunityDownloadCentre")

                        If Not (GblnPastelLowVer Or
                           GblnPastelHighVer Or
                           IsCalvefenVisionBIProduct() Or
                            IsVIPBIProduct() Or
                           IsPastelAuditorBIProduct() Or
                           IsPastel2009BIProduct() Or
                           IsPastelXpress2009BIProduct() Or
                           IsPastelV11BIProduct() Or
                       IsPastelXpressV11BIProduct() Or
                            IsEvdaviaWGE()) _
                         Then lstMethods = AddToArray(lstMethods, "Serialise")
                    End If

                    ' UpdateLibs lies outside the security test, so it depends only on the edition
                    ' exclusion.
                    If Not (GblnPastelLowVer Or
                              GblnPastelHighVer Or
                           IsCalvefenVisionBIProduct() Or
                                    IsVIPBIProduct() Or
                           IsPastelAuditorBIProduct() Or
                           IsPastel2009BIProduct() Or
                           IsPastelXpress2009BIProduct() Or
                           IsPastelV11BIProduct() Or
                       IsPastelXpressV11BIProduct() Or
                                    IsEvdaviaWGE()) _
                         Then lstMethods = AddToArray(lstMethods, "UpdateLibs")
                End If

                ' Unlike client mode, import here has no trialing override and no bulk-import
                ' entry.
                If Not GSesh("IsSecurityOn") Then
                    If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() Then
                        If IsBICore() Then
                            If GIntegrator.FeatureSupport.ImportingReports Then
                                lstMethods = AddToArray(lstMethods, "ImportReport")
                            End If
                        Else
                            lstMethods = AddToArray(lstMethods, "ImportReport")
                        End If

                    End If
                End If

                lstMethods = AddToArray(lstMethods, "Divider2")

                lstMethods = AddToArray(lstMethods, "CompressXLFile")

                lstMethods = AddToArray(lstMethods, "UnCompressXLFile")


            End If

            ' The shared tail applies to every mode; IsBICore skips all login-related entries.
            If Not IsBICore() Then
                ' The user entries appear when security is on, or when feature 24 is supported and
                ' the session's security model is user-level security.
                If GSesh("IsSecurityOn") Or
                       (FeatureSupported(24) And (GSesh("@SECURITY_MODEL_ID@") = CXLentReport.eSecurityModel.eUserLevelSecurity)) Then

                    lstMethods = AddToArray(lstMethods, "Divider5")

                    lstMethods = AddToArray(lstMethods, "LoggedInUser")

                    lstMethods = AddToArray(lstMethods, "ChangePassword")
                End If

                ' RefreshCredentials needs security actually on; the security-model case above
                ' does not add it.
                If CBool(GSesh("IsSecurityOn")) Then
                    lstMethods = AddToArray(lstMethods, "RefreshCredentials")
                End If
            End If


            ' This edition list differs from the exclusion lists above: it leaves out the
            ' Calvefen, VIP and WGE checks and adds BICore.
            If GblnPastelLowVer Or
                  GblnPastelHighVer Or
                  IsPastelAuditorBIProduct() Or
                  IsPastel2009BIProduct() Or
                  IsPastelXpress2009BIProduct() Or
                  IsPastelV11BIProduct() Or
                  IsPastelXpressV11BIProduct() Or
              IsBICore() Then

                ' Divider6 and PVSCONNMGR are always added together.
                lstMethods = AddToArray(lstMethods, "Divider6")
                lstMethods = AddToArray(lstMethods, "PVSCONNMGR")
            End If

            ' The scheduler needs client mode, a scheduler flag equal to True and the web flag on.
            If eLaunchMode = eRunMode.eClient And
           GSesh("SchedulerFeatureAvailable") = True And
               GSesh("IsWebOn") Then

                lstMethods = AddToArray(lstMethods, "SchedulerTool")

            End If

            ' For example, in ETL mode with IsETLOn and IsSAASOn both true, the list gains
            ' Divider7, DateDimTool, WarehouseToolBox, then ConfigureDCSAddress.
            If eLaunchMode = eRunMode.eETL Then
                If CBool(GSesh("IsETLOn")) Then
                    lstMethods = AddToArray(lstMethods, "Divider7")
                    lstMethods = AddToArray(lstMethods, "DateDimTool")
                    lstMethods = AddToArray(lstMethods, "WarehouseToolBox")
                End If
            End If

            If CBool(GSesh("IsSAASOn")) Then
                If eLaunchMode = eRunMode.eETL Then
                    ' This entry is limited to ETL mode even though the outer test reads only the
                    ' session flag.
                    lstMethods = AddToArray(lstMethods, "ConfigureDCSAddress")
                End If
            End If

            If eLaunchMode = eRunMode.eClient Then
                ' ManageReportScope appears only in client mode when GetTenant returns an object.
                If GetTenant() IsNot Nothing Then lstMethods = AddToArray(lstMethods, "ManageReportScope")
            End If

            If IsAllarixBI() Or
                SupportsTenanting() Then
                ' The tenant group always ends with ClearTenantConnectionCache; the viewer entry
                ' also needs the IsBICore or IsAllarixBI check and a DisableViewConnectionProps
                ' flag equal to False.
                lstMethods = AddToArray(lstMethods, "Divider8")
                If IsBICore() Or IsAllarixBI() Then
                    If GSesh("DisableViewConnectionProps") = False Then lstMethods = AddToArray(lstMethods, "LaunchTenantViewer")
                End If
                lstMethods = AddToArray(lstMethods, "ClearTenantConnectionCache")
            End If

            ' SwitchToEnglish is always the last possible entry, added when the resource manager
            ' is not running in the system locale.
            If Not GResourceManager.RunningInSystemLocale Then lstMethods = AddToArray(lstMethods, "SwitchToEnglish")

            ' An unrecognised launch mode with no tail condition met returns Nothing.
            Return lstMethods

        End Get
    End Property

End Class
