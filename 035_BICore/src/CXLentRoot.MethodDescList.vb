' Builds the list of menu captions for the root node's custom-method menu each time the
' MethodDescList property is read, by passing one Object through AddToArray and reassigning the
' result at every step. The launch mode picks one of three blocks (admin, client, or OLAP/ETL).
' Each block's entries are gated by global product flags, session values read from GSesh, and
' feature and licence checks. After that block, entries shared across modes are added for
' security, the database manager, the scheduler, ETL tools, tenancy and cached connections.
' Nothing is cached, so the result always reflects the current globals and session state, and the
' setter ignores any value given to it.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Security.Cryptography
Imports ADODB
Imports BICore.SignalUI.Signals
Imports BICore.SignalUI
Imports Newtonsoft.Json
Imports team.evdavia.utils.evdaviaSigning
Imports System.IO
Imports System.Drawing
Imports Telerik.WinControls
Imports Telerik.WinControls.UI

Partial Public Class CXLentRoot
    Implements PLLIB.IBrowsable
    Implements PLLIB.IAddChildren
    Implements PLLIB.IEditable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICustomMethods
    Implements PLLIB.IPasteInto
    Implements PLLIB.IMessageBoard
    Implements PLLIB.IPermissionCheck
    Implements PLLIB.ISnapChooseIcon
    Implements PLLIB.ISignalUI


#Region "Menu Functions"

    ''' <summary>
    ''' Read-only in practice: the getter rebuilds the list from scratch on every read, and the
    ''' empty setter discards whatever is assigned.
    ''' </summary>
    Public Property MethodDescList As Object Implements PLLIB.ICustomMethods.MethodDescList
        Get
            ' Starts as Nothing. If eLaunchMode matches none of the handled modes and no later
            ' condition holds, the getter returns Nothing rather than an empty list.
            Dim MethodList As Object

            ' Admin mode: the management, metabase, log and engine entries.
            If eLaunchMode = modIxsaNixAdmin.eRunMode.eAdmin Then 'ADMIN MODE FUNCTIONS

                'Starting with basic module functions
                If ShowSecurityManager() = True Then MethodList = AddToArray(MethodList, "Security Manager")
                ' All ten product checks must be False before the update-system check is even
                ' asked. The same ten-way test gates "Client Libraries Report" and "License
                ' Manager" below, so a product matching any one flag sees none of them.
                If (gblnPastelLowVer = False) And (gblnPastelHighVer = False) And IsCalvefenVisionBIProduct() = False And IsVIPBIProduct() = False And IsPastelAuditorBIProduct() = False And IsPastel2009BIProduct() = False And IsPastelXpress2009BIProduct() = False And IsPastelV11BIProduct() = False And IsPastelXpressV11BIProduct() = False And IsEvdaviaWGE() = False Then
                    If ProductUsesEvdaviaUpdateSystem() = True Then MethodList = AddToArray(MethodList, "Update Client Libraries")
                End If
                ' This is the only admin entry added without any product or session condition.
                MethodList = AddToArray(MethodList, "Update Metabase")
                If (gblnPastelLowVer = False) And (gblnPastelHighVer = False) And IsCalvefenVisionBIProduct() = False And IsVIPBIProduct() = False And IsPastelAuditorBIProduct() = False And IsPastel2009BIProduct() = False And IsPastelXpress2009BIProduct() = False And IsPastelV11BIProduct() = False And IsPastelXpressV11BIProduct() = False And IsEvdaviaWGE() = False Then
                    If ProductUsesEvdaviaUpdateSystem() = True Then MethodList = AddToArray(MethodList, "Client Libraries Report")
                End If

                ' The "-" entries sit between caption groups. This group is skipped entirely when
                ' the community feature is not included.
                If FeatureIncludeCommunity() = True Then
                    MethodList = AddToArray(MethodList, "-")
                    MethodList = AddToArray(MethodList, "Configure Internet Connection")

                    ' Example: if any of the ten product flags is True, the Community entry is
                    ' added even when the flag in the ElseIf is also set, because the first branch
                    ' wins. Only when all ten are False and that ElseIf flag is True is the entry
                    ' left out.
                    If gblnPastelLowVer = True Or gblnPastelHighVer = True Or IsCalvefenVisionBIProduct() = True Or IsVIPBIProduct() = True Or IsPastelAuditorBIProduct() = True Or IsPastel2009BIProduct() = True Or IsPastelXpress2009BIProduct() = True Or IsPastelV11BIProduct() = True Or IsPastelXpressV11BIProduct() = True Or IsEvdaviaWGE() = True Then
                        MethodList = AddToArray(MethodList, gstrSystemName & " Community")
                    ElseIf gblnSageBICVer = True Then
                    Else
                        MethodList = AddToArray(MethodList, gstrSystemName & " Community")
                    End If
                End If

                If (gblnPastelLowVer = False) And (gblnPastelHighVer = False) And IsCalvefenVisionBIProduct() = False And IsVIPBIProduct() = False And IsPastelAuditorBIProduct() = False And IsPastel2009BIProduct() = False And IsPastelXpress2009BIProduct() = False And IsPastelV11BIProduct() = False And IsPastelXpressV11BIProduct() = False And IsEvdaviaWGE() = False Then
                    ' Either the update system or the serialisation system is enough to show
                    ' License Manager.
                    If ProductUsesEvdaviaUpdateSystem() = True Or ProductUsesEvdaviaSerialisationSystem() = True Then
                        MethodList = AddToArray(MethodList, "License Manager")
                    End If
                End If

                MethodList = AddToArray(MethodList, "-")
                MethodList = AddToArray(MethodList, "Configure Engine")
                MethodList = AddToArray(MethodList, "-")
                MethodList = AddToArray(MethodList, "Open Log File")
                MethodList = AddToArray(MethodList, "Delete Log File")
                If ShowHandShakePinGenerator Then
                    MethodList = AddToArray(MethodList, "-")
                    MethodList = AddToArray(MethodList, "Authorise Remote Report Import")
                End If
                ' The session value is used directly as a Boolean through late binding, which
                ' Option Strict Off allows. This pair of transform entries also appears for the
                ' hand-shake pin case above, without the separate "-" group.
                If ShowHandShakePinGenerator Or GSesh("GenerateContainerTransforms") Then
                    MethodList = AddToArray(MethodList, "Generate Container Transform File")
                    MethodList = AddToArray(MethodList, "Generate Container Transform File (Encrypted)")
                End If
                ' IsIn against a one-element array amounts to an equality test with the master
                ' licence level. Running in the IDE bypasses it.
                If IsIn(New Object() {eLicenseLevel.eMaster}, GSesh.Item("LicenseLevel")) = True Or RunningInIDE() Then
                    MethodList = AddToArray(MethodList, "Query Metabase")
                End If

                MethodList = AddToArray(MethodList, "Show System Variables")

                If GSesh.Item("IsETLOn") Then
                    MethodList = AddToArray(MethodList, "-")
                    MethodList = AddToArray(MethodList, "ETL Manager")
                End If

                If GSesh.Item("IsOLAPOn") Then
                    MethodList = AddToArray(MethodList, "-")
                    ' The caption comes from GetSolutionOLAPDesc, so its text can vary by solution
                    ' rather than being a fixed string.
                    MethodList = AddToArray(MethodList, GetSolutionOLAPDesc())
                End If

                If FeatureIncludeDirectQuery() Then
                    MethodList = AddToArray(MethodList, "-")
                    MethodList = AddToArray(MethodList, "Direct Query")
                End If
            ElseIf eLaunchMode = modIxsaNixAdmin.eRunMode.eClient Then 'EXCEL MODE FUNCTIONS

                ' Client mode: Excel-side entries, hidden-report toggling and report import.
                If ShowSecurityManager() = True Then MethodList = AddToArray(MethodList, "Security Manager")
                MethodList = AddToArray(MethodList, "Unlock Excel")
                MethodList = AddToArray(MethodList, "Switch Output Mode")
                ' The caption shows the opposite of the current state. For example, with
                ' gblnShowHiddenReports True the menu offers "Do Not Show Hidden Reports".
                MethodList = AddToArray(MethodList, IIf(gblnShowHiddenReports = True, "Do Not Show Hidden Reports", "Show Hidden Reports"))
                MethodList = AddToArray(MethodList, "Show System Variables")

                If FeatureIncludeCommunity() = True Then
                    ' Unlike admin mode, the internet, Community and License Manager entries here
                    ' also need security to be off in the session.
                    If Not GSesh.Item("IsSecurityOn") Then
                        MethodList = AddToArray(MethodList, "-")
                        MethodList = AddToArray(MethodList, "Configure Internet Connection")

                        If gblnPastelLowVer = True Or gblnPastelHighVer = True Or IsCalvefenVisionBIProduct() = True Or IsVIPBIProduct() = True Or IsPastelAuditorBIProduct() = True Or IsPastel2009BIProduct() = True Or IsPastelXpress2009BIProduct() = True Or IsPastelV11BIProduct() = True Or IsPastelXpressV11BIProduct() = True Or IsEvdaviaWGE() = True Then
                            MethodList = AddToArray(MethodList, gstrSystemName & " Community")
                        ElseIf gblnSageBICVer = True Then
                        Else
                            MethodList = AddToArray(MethodList, gstrSystemName & " Community")
                        End If

                        If (gblnPastelLowVer = False) And (gblnPastelHighVer = False) And IsCalvefenVisionBIProduct() = False And IsVIPBIProduct() = False And IsPastelAuditorBIProduct() = False And IsPastel2009BIProduct() = False And IsPastelXpress2009BIProduct() = False And IsPastelV11BIProduct() = False And IsPastelXpressV11BIProduct() = False And IsEvdaviaWGE() = False Then
                            If ProductUsesEvdaviaUpdateSystem() = True Or ProductUsesEvdaviaSerialisationSystem() = True Then
                                MethodList = AddToArray(MethodList, "License Manager")
                            End If
                        End If
                    End If
                End If

                If (gblnPastelLowVer = False) And (gblnPastelHighVer = False) And IsCalvefenVisionBIProduct() = False And IsVIPBIProduct() = False And IsPastelAuditorBIProduct() = False And IsPastel2009BIProduct() = False And IsPastelXpress2009BIProduct() = False And IsPastelV11BIProduct() = False And IsPastelXpressV11BIProduct() = False And IsEvdaviaWGE() = False Then
                    If ProductUsesEvdaviaUpdateSystem() = True Then MethodList = AddToArray(MethodList, "Update Client Libraries")
                End If
                ' Import entries show when security is off, or regardless of security for any of
                ' the four listed product checks.
                If Not GSesh.Item("IsSecurityOn") Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or IsAllarixBI() Or IsBICore() Then
                    ' There are two ways through. One is being in none of the three restricted
                    ' licence states. The other is a product that supports trialling report
                    ' import, which lets even a trial or limited licence see the entry.
                    If (Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() And Not IsAllaRixBIAndOnlyReportViewerWithNoConnecorOrRMNGLicensed()) _
                    Or DoesProductSupportTrialingOfFeature(eTrialableFeautures.eImportReport) Then
                        If IsBICore() Then
                            If GIntegrator.FeatureSupport.ImportingReports Then
                                ' The menu suffix from GetTrialableFeautureMenuSuffix is appended
                                ' to the caption, so the exact text varies with the trial state.
                                MethodList = AddToArray(MethodList, "Import Report" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eImportReport))
                            End If
                        Else
                            MethodList = AddToArray(MethodList, "Import Report" & GetTrialableFeautureMenuSuffix(eTrialableFeautures.eImportReport))
                        End If

                        ' Only the core product gets a bulk import entry inside the trial/licence
                        ' condition.
                        If IsBICore() Then
                            If eLaunchMode = modIxsaNixAdmin.eRunMode.eAdmin Or eLaunchMode = modIxsaNixAdmin.eRunMode.eClient Then
                                MethodList = AddToArray(MethodList, "Bulk Import/Update")
                            Else
                                MethodList = AddToArray(MethodList, "Bulk Import/Update Reports")
                            End If
                        End If
                    End If

                    ' This entry depends only on the outer security/product gate, not on the
                    ' trial/licence condition above it.
                    If IsAllarixBI() Then
                        MethodList = AddToArray(MethodList, "Bulk Import/Update Reports")
                    End If
                End If
                MethodList = AddToArray(MethodList, "-")

                ' The compress and uncompress entries close the client block after a separator,
                ' whatever flags are set.
                MethodList = AddToArray(MethodList, "Compress XL File")
                MethodList = AddToArray(MethodList, "UnCompress XL_ File")

            ElseIf eLaunchMode = modIxsaNixAdmin.eRunMode.eOLAP Or eLaunchMode = modIxsaNixAdmin.eRunMode.eETL Then 'DB MANAGER MODE FUNCTIONS

                ' OLAP/ETL block. Execution mode switching is offered only in ETL mode.
                If eLaunchMode = modIxsaNixAdmin.eRunMode.eETL Then MethodList = AddToArray(MethodList, "Change Execution Mode")

                MethodList = AddToArray(MethodList, "Show System Variables")

                ' The whole online section (internet, Community, licences, library updates) is
                ' skipped for this product.
                If Not IsAllarixBI() Then
                    If Not GSesh.Item("IsSecurityOn") Then
                        MethodList = AddToArray(MethodList, "-")
                        MethodList = AddToArray(MethodList, "Configure Internet Connection")

                        ' This product test checks six flags, not ten. So the other four product
                        ' flags do not force the Community entry in this mode; for them it depends
                        ' on the ElseIf flag instead.
                        If gblnPastelLowVer = True Or gblnPastelHighVer = True Or IsCalvefenVisionBIProduct() = True Or IsVIPBIProduct() = True Or IsPastelAuditorBIProduct() = True Or IsEvdaviaWGE() = True Then
                            MethodList = AddToArray(MethodList, gstrSystemName & " Community")
                        ElseIf gblnSageBICVer = True Then
                        Else
                            MethodList = AddToArray(MethodList, gstrSystemName & " Community")
                        End If

                        If (gblnPastelLowVer = False) And (gblnPastelHighVer = False) And IsCalvefenVisionBIProduct() = False And IsVIPBIProduct() = False And IsPastelAuditorBIProduct() = False And IsPastel2009BIProduct() = False And IsPastelXpress2009BIProduct() = False And IsPastelV11BIProduct() = False And IsPastelXpressV11BIProduct() = False And IsEvdaviaWGE() = False Then
                            ' Unlike the admin and client blocks, License Manager here needs no
                            ' update or serialisation system check.
                            MethodList = AddToArray(MethodList, "License Manager")
                        End If
                    End If

                    If (gblnPastelLowVer = False) And (gblnPastelHighVer = False) And IsCalvefenVisionBIProduct() = False And IsVIPBIProduct() = False And IsPastelAuditorBIProduct() = False And IsPastel2009BIProduct() = False And IsPastelXpress2009BIProduct() = False And IsPastelV11BIProduct() = False And IsPastelXpressV11BIProduct() = False And IsEvdaviaWGE() = False Then
                        ' Update Client Libraries is likewise added here without the
                        ' ProductUsesEvdaviaUpdateSystem check.
                        MethodList = AddToArray(MethodList, "Update Client Libraries")
                    End If
                End If

                If Not GSesh.Item("IsSecurityOn") Then
                    If Not gblnInFreeLicenseTrialMode And Not IsAllaRixBIANDLimitedFreeLicenceMode() Then
                        If IsBICore() Then
                            If GIntegrator.FeatureSupport.ImportingReports Then
                                ' This block is only entered for OLAP or ETL, so Switch always
                                ' finds a match. It yields "Import Cube Definition" for OLAP and
                                ' "Import ETL Package" for ETL.
                                MethodList = AddToArray(MethodList, Switch(eLaunchMode = eRunMode.eOLAP, "Import Cube Definition", eLaunchMode = eRunMode.eETL, "Import ETL Package"))
                            End If
                        Else
                            MethodList = AddToArray(MethodList, Switch(eLaunchMode = eRunMode.eOLAP, "Import Cube Definition", eLaunchMode = eRunMode.eETL, "Import ETL Package"))
                        End If
                    End If
                End If

                MethodList = AddToArray(MethodList, "-")

                MethodList = AddToArray(MethodList, "Compress XL File")
                MethodList = AddToArray(MethodList, "UnCompress XL_ File")
            End If

            ' The credential entries are shared by all modes but are never shown for the core
            ' product.
            If IsBICore() = False Then
                ' In VB, And binds tighter than Or, so this reads as IsSecurityOn Or (secured-mode
                ' feature And user-level security model). For example, with security off, the
                ' feature supported and user-level security, the credential entries still appear.
                If GSesh.Item("IsSecurityOn") Or FeatureSupported(eFeature.eRunningReportsInSecuredMode) And GSesh.Item("@SECURITY_MODEL_ID@") = CXLentReport.eSecurityModel.eUserLevelSecurity Then
                    MethodList = AddToArray(MethodList, "-")
                    MethodList = AddToArray(MethodList, "View Logged In Credentials")
                    MethodList = AddToArray(MethodList, "Change Logon Password")
                End If

                If GSesh.Item("IsSecurityOn") Then
                    ' Refreshing credentials needs security actually on; the secured-mode feature
                    ' alone is not enough.
                    MethodList = AddToArray(MethodList, "Refresh Security Credentials")
                End If
            End If

            ' The database manager entry is offered in every launch mode for the listed products
            ' or the core product.
            If gblnPastelLowVer = True Or gblnPastelHighVer = True Or IsPastelAuditorBIProduct() = True Or IsPastel2009BIProduct() = True Or IsPastelXpress2009BIProduct() = True Or IsPastelV11BIProduct() = True Or IsPastelXpressV11BIProduct() = True Or IsBICore() Then
                MethodList = AddToArray(MethodList, "-")
                MethodList = AddToArray(MethodList, "PVS.SQL DB Manager")
            End If

            ' This needs client mode plus both session flags. The scheduler flag is compared to
            ' True while the web flag is converted implicitly.
            If eLaunchMode = modIxsaNixAdmin.eRunMode.eClient And GSesh.Item("SchedulerFeatureAvailable") = True And GSesh.Item("IsWebOn") Then
                MethodList = AddToArray(MethodList, "Scheduler Tool (via Request Server)")
            End If

            ' The date dimension and warehouse tools need both ETL mode and ETL switched on in the
            ' session.
            If eLaunchMode = modIxsaNixAdmin.eRunMode.eETL Then
                If GSesh.Item("IsETLOn") Then
                    MethodList = AddToArray(MethodList, "-")
                    MethodList = AddToArray(MethodList, "Date Dimension Tool")
                    MethodList = AddToArray(MethodList, "Warehouse Toolbox")
                End If
            End If

            ' The DCS URL entry needs both the SaaS session flag and ETL mode.
            If GSesh.Item("IsSAASOn") Then
                If eLaunchMode = modIxsaNixAdmin.eRunMode.eETL Then
                    MethodList = AddToArray(MethodList, "Set DCS URL")
                End If
            End If

            If eLaunchMode = modIxsaNixAdmin.eRunMode.eClient Then
                ' Object scope management only appears when GetTenant returns a tenant, so it is
                ' hidden for untenanted sessions.
                If GetTenant() IsNot Nothing Then
                    MethodList = AddToArray(MethodList, "Manage Object Scope")
                End If
            End If

            ' Cache entries show for this product or any tenanting-capable one. The viewer is
            ' further limited to two products and hidden when DisableViewConnectionProps is set.
            If IsAllarixBI() Or SupportsTenanting() Then
                MethodList = AddToArray(MethodList, "-")
                If IsBICore() Or IsAllarixBI() Then
                    If GSesh.Item("DisableViewConnectionProps") = False Then
                        MethodList = AddToArray(MethodList, "Tenant Cache Viewer")
                    End If
                End If
                ' Clearing cached connection information is offered whenever this section is
                ' entered, even when the viewer is hidden.
                MethodList = AddToArray(MethodList, "Clear All Cached Connection Information")
            End If

            If Not GResourceManager.RunningInSystemLocale Then
            End If

            ' Returns the accumulated list as built. It is not copied, and it is Nothing if no
            ' entry was ever added.
            Return MethodList
        End Get
        Set(ByVal value As Object)

        End Set
    End Property


#End Region


End Class
