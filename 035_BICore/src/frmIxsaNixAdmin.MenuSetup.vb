' Builds the admin form's menu registry and toolbar separators for the current product and mode.
' InitialiseMenus replaces mclnMenus with a new collection and adds one BuildMenuItem result per
' menu item, keyed by the item's Name. Each entry is built from the item, its top-level parent
' menu, an array of interface or type names such as "IEditable" or "CXLentReport", a flag, zero
' and RebuildMode. Which entries are added depends on product checks, session values and the
' form's Mode, and AddToolstripSeparator marks the group boundaries on tlbMain. WhatChildren maps
' a type code to its child type code, and ZoneIn walks a dotted address down an IBrowsable tree.
#Region " Imports "

Imports ADODB
Imports GALVALIO.Registry
Imports VB = Microsoft.VisualBasic
Imports GALVALIO
Imports System.Linq
Imports GALVALIO.INTRESOURCE_DONGLEMENUS

#End Region

Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

#Region "Declarations"
    ''' <summary>
    ''' Keyed by each menu item's Name, so a name may be added only once per InitialiseMenus call; a
    ''' second Add with the same key makes the Collection throw.
    ''' </summary>
    Private mclnMenus As Collection

#End Region

#Region " Standard Code "

    ''' <summary>
    ''' RebuildMode is passed unchanged to every BuildMenuItem call below.
    ''' </summary>
    Public Sub InitialiseMenus(Optional ByVal RebuildMode As Boolean = False)

        ' Help About is enabled by default, and only BICore lets the white-labelling settings turn
        ' it off.
        Dim isMainHelpEnabled As Boolean
        isMainHelpEnabled = True

        If IsBICore() Then
            isMainHelpEnabled = GIntegrator.WhiteLabelling.HelpAboutEnabled
        End If

        ' A fresh collection on every call prevents the duplicate-key errors that re-adding the
        ' same names to the previous collection would raise.
        mclnMenus = New Microsoft.VisualBasic.Collection


        ' Nothing in this method sets these two items visible again, so once hidden they stay
        ' hidden on later calls.
        If gblnPastelLowVer Or gblnPastelHighVer Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or IsEvdaviaWGE() Or IsAllarixBI() Then

            mnuSwitchMetaData.Visible = False
            mnuCentraliseUpdates.Visible = False

        End If

        If IsAllarixBI() Then

            mnuProxy.Visible = False

            ' The ampersand makes C the access key of the renamed Exit item.
            mnuExit.Text = "&Close"


        End If


        'Set the Edit X Menu

        '####Add Children
        mclnMenus.Add(BuildMenuItem(Me.mnuAddChildren, Me.mnuMainEditX, New Object() {"IBrowsable"}, True, 0, RebuildMode), Me.mnuAddChildren.Name)

        '####DeleteX
        mclnMenus.Add(BuildMenuItem(Me.mnuDelete, Me.mnuMainEditX, New Object() {"IDeletable"}, True, 0, RebuildMode), Me.mnuDelete.Name)

        '####Rename
        mclnMenus.Add(BuildMenuItem(Me.mnuRename, Me.mnuMainEditX, New Object() {"IEditable"}, False, 0, RebuildMode), Me.mnuRename.Name)

        '####Properties
        mclnMenus.Add(BuildMenuItem(Me.mnuProperties, Me.mnuMainEditX, New Object() {"IEditable"}, True, 0, RebuildMode), Me.mnuProperties.Name)

        '####Refresh
        mclnMenus.Add(BuildMenuItem(Me.mnuRefresh, Me.mnuMainEditX, New Object() {"IBrowsable"}, True, 0, RebuildMode), Me.mnuRefresh.Name)

        '####Move Next
        mclnMenus.Add(BuildMenuItem(Me.mnuMoveNext, Me.mnuMainEditX, New Object() {"IBrowsable"}, False, 0, RebuildMode), Me.mnuMoveNext.Name)

        '####Move Previous
        mclnMenus.Add(BuildMenuItem(Me.mnuMovePrevious, Me.mnuMainEditX, New Object() {"IBrowsable"}, False, 0, RebuildMode), Me.mnuMovePrevious.Name)

        '####Copy
        mclnMenus.Add(BuildMenuItem(Me.mnuCopy, Me.mnuMainEditX, New Object() {"ICopy"}, True, 0, RebuildMode), Me.mnuCopy.Name)

        '####Paste
        mclnMenus.Add(BuildMenuItem(Me.mnuPaste, Me.mnuMainEditX, New Object() {"IPasteInto"}, True, 0, RebuildMode), Me.mnuPaste.Name)

        '####Move
        mclnMenus.Add(BuildMenuItem(Me.mnuMove, Me.mnuMainEditX, New Object() {"IMoveable"}, True, 0, RebuildMode), Me.mnuMove.Name)


        '####Parse
        mclnMenus.Add(BuildMenuItem(Me.mnuParse, Me.mnuMainEditX, New Object() {"IParseable"}, True, 0, RebuildMode), Me.mnuParse.Name)

        ' Ends the edit group on the toolbar; no separator is added if the last toolbar item is
        ' already one.
        AddToolstripSeparator(tlbMain)

        '###########End of CXLentReport##############
        If (Mode = enumModes.eRunRepots) Or (Mode = enumModes.eOLAPManager) Or (Mode = enumModes.eETLManager) Then

            '####Run
            mclnMenus.Add(BuildMenuItem(Me.mnuRun, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuRun.Name)

        End If

        '##########start of specific functionality for remit and admin only

        If Mode = enumModes.eRunRepots Then
            '####sample
            mclnMenus.Add(BuildMenuItem(Me.mnuSample, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuSample.Name)

            '####make template
            mclnMenus.Add(BuildMenuItem(Me.mnuMakeTemplate, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuMakeTemplate.Name)


            '####un-assign template
            mclnMenus.Add(BuildMenuItem(Me.mnuUnAssignTemplate, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuUnAssignTemplate.Name)

            '####design
            mclnMenus.Add(BuildMenuItem(Me.mnuDesign, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuDesign.Name)

            '####lock
            If Not gblnExpressVer Then
                ' Lock and Unlock are registered only outside the express version, and only as a
                ' pair.
                mclnMenus.Add(BuildMenuItem(Me.mnuLock, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuLock.Name)

                '####unlock
                mclnMenus.Add(BuildMenuItem(Me.mnuUnLock, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuUnLock.Name)
            End If

        End If

        If (Mode = enumModes.eRunRepots) Or (Mode = enumModes.eOLAPManager) Or (Mode = enumModes.eETLManager) Then

            '####history
            mclnMenus.Add(BuildMenuItem(Me.mnuHistory, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuHistory.Name)

            'Creates pipline files for BICore Desktop otherwise disable this menu.
            If IsBICore() Then
                ' Under BICore the pipeline item is registered only when the desktop viewer is
                ' supported; otherwise it is left out of mclnMenus entirely.
                If GIntegrator.FeatureSupport.DeskTopViewer Then
                    mclnMenus.Add(BuildMenuItem(Me.mnuCreatePipFile, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuCreatePipFile.Name)
                End If
            Else
                'If not Bicore then just visible
                mclnMenus.Add(BuildMenuItem(Me.mnuCreatePipFile, Me.mnuMainReportX, New Object() {"CXLentReport"}, True, 0, RebuildMode), Me.mnuCreatePipFile.Name)
            End If


        End If

        ' Same three modes as the Run and History blocks, so this separator follows a report group
        ' that was actually added.
        If (Mode = enumModes.eRunRepots) Or (Mode = enumModes.eOLAPManager) Or (Mode = enumModes.eETLManager) Then

            AddToolstripSeparator(tlbMain)

        End If

        'codes for instances

        If Mode = enumModes.eHistory Then

            '####open
            mclnMenus.Add(BuildMenuItem(Me.mnuOpen, Me.mnuMainInstanceX, New Object() {"CXLentInstance"}, True, 0, RebuildMode), Me.mnuOpen.Name)

            ' In history mode the instance group gets its own separator after Open.
            AddToolstripSeparator(tlbMain)


        End If

        'set the Help X Menu

        mclnMenus.Add(BuildMenuItem(Me.mnuHelp, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelp.Name)

        '########about
        If isMainHelpEnabled Then
            ' About is registered only when isMainHelpEnabled survived the BICore white-labelling
            ' check above.
            mclnMenus.Add(BuildMenuItem(Me.mnuAbout, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuAbout.Name)
        End If


        ' BICore always gets About Solution; other products get it only when BrandingEnabled is
        ' true and none of the listed product checks or SolutionID values match. Because Or does
        ' not short-circuit, every check and GSesh lookup runs on each call.
        If IsBICore() Or ((GSesh("BrandingEnabled") = True) And Not (gblnPastelLowVer Or gblnPastelHighVer Or gblnSageBICVer Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or IsAllarixBI() Or GSesh("SolutionID") = 5 Or GSesh("SolutionID") = 6 Or GSesh("SolutionID") = 7 Or GSesh("SolutionID") = 14 Or GSesh("SolutionID") = 15 Or GSesh("SolutionID") = 8 Or GSesh("SolutionID") = 9 Or GSesh("SolutionID") = 11 Or GSesh("SolutionID") = 12)) Then
            If IsBICore() Then
                ' BICore relabels the item with its alias before it is registered, so the new text
                ' is in place when BuildMenuItem runs.
                mnuAboutSolution.Text = GIntegrator.HelpAboutSolutionAlias
            End If
            mclnMenus.Add(BuildMenuItem(Me.mnuAboutSolution, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuAboutSolution.Name)
        End If

        '########About Us
        If Not (gblnPastelLowVer Or gblnPastelHighVer Or IsCalvefenVisionBIProduct() Or IsVIPBIProduct() Or IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct()) And ProductUsesEvdaviaUpdateSystem() Then

            '###########Licence
            mclnMenus.Add(BuildMenuItem(Me.mnuLibInfo, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuLibInfo.Name)

        End If

        ' ######## START of Pastel
        If Not (gblnPastelLowVer Or gblnPastelHighVer Or IsPastelAuditorBIProduct() Or IsPastel2009BIProduct() Or IsPastelXpress2009BIProduct() Or gblnSageBICVer) Then

            ' Each link is registered together with the divider above it, and only when the link's
            ' Visible is true at the time of this call. A hidden link therefore leaves no stray
            ' divider behind.
            If mnuHelpWebSite.Visible Then
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDiv1, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDiv1.Name)

                mclnMenus.Add(BuildMenuItem(Me.mnuHelpWebSite, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpWebSite.Name)
            End If

            If mnuAcademyWebSite.Visible Then
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDiv2, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDiv2.Name)

                mclnMenus.Add(BuildMenuItem(Me.mnuAcademyWebSite, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuAcademyWebSite.Name)
            End If

            If mnuHelpInfoBase.Visible Then
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDiv4, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDiv4.Name)

                mclnMenus.Add(BuildMenuItem(Me.mnuHelpInfoBase, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpInfoBase.Name)
            End If

            If mnuHelpContactUs.Visible Then
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDiv3, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDiv3.Name)

                mclnMenus.Add(BuildMenuItem(Me.mnuHelpContactUs, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpContactUs.Name)
            End If

            If mnuHelpFeedback.Visible Then
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDiv5, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDiv5.Name)

                mclnMenus.Add(BuildMenuItem(Me.mnuHelpFeedback, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpFeedback.Name)
            End If

            If mnuHelpPoweredBy.Visible Then
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDiv6, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDiv6.Name)
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpPoweredBy, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpPoweredBy.Name)
            End If

            If mnuHelpDataDictionary.Visible Then
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDiv7, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDiv7.Name)
                mclnMenus.Add(BuildMenuItem(Me.mnuHelpDataDictionary, Me.mnuMainHelpX, New Object() {"ALL"}, False, 0, RebuildMode), Me.mnuHelpDataDictionary.Name)
            End If


        End If
        ' ######### End of Pastel

        AddToolstripSeparator(tlbMain)

    End Sub

    ''' <summary>
    ''' Adds a separator unless the last toolbar item is already one, so back-to-back calls with
    ''' nothing added between them produce a single separator. On an empty toolstrip the check is
    ''' skipped and a separator is added.
    ''' </summary>
    Private Sub AddToolstripSeparator(ByRef toolstrip As ToolStrip)
        If toolstrip.Items.Count > 0 Then
            If TryCast(toolstrip.Items.Item(toolstrip.Items.Count - 1), ToolStripSeparator) IsNot Nothing Then
                Exit Sub
            End If
        End If

        toolstrip.Items.Add(New ToolStripSeparator())
    End Sub

    ''' <summary>
    ''' Returns the child type code for a parent code: "Con" gives "Container", and "Container" or
    ''' "ContainerLocked" gives "Expr". "ConTyp" gives an empty string, and any other code leaves
    ''' the result unassigned, so it returns Nothing.
    ''' </summary>
    Public Function WhatChildren(ByVal MyTypeCode As String) As String
        Select Case MyTypeCode
            Case "ConTyp"
                WhatChildren = ""
            Case "Con"
                WhatChildren = "Container"
            Case "Container", "ContainerLocked"
                WhatChildren = "Expr"
        End Select

    End Function


    ''' <summary>
    ''' Works by moving the browse position with SSeek at each level. The function's own value is
    ''' never set, so it returns Nothing.
    ''' </summary>
    Private Function ZoneIn(ByRef TopOpbject As PLLIB.IBrowsable, ByVal strO_Address As String)
        'Standard proc to zoom in on the deepest object
        ' by trying to access children (if it can) by specified address

        Dim Pos As Integer
        Dim CurAddr As String
        Dim tmpAddr As String

        ' Working copy of the address; each pass removes its first dot-separated segment.
        tmpAddr = strO_Address

        Do
            ' InStr is 1-based and returns 0 when no dot remains, so Pos - 1 is the length of the
            ' leading segment.
            Pos = InStr(tmpAddr, ".")
            If Pos > 0 Then
                CurAddr = VB.Left(tmpAddr, Pos - 1)
                tmpAddr = Mid(tmpAddr, Pos + 1)
            ElseIf Len(tmpAddr) > 0 Then
                CurAddr = tmpAddr
                tmpAddr = ""
            Else
                ' Reached when the address is empty, so an empty address does nothing.
                Exit Do
            End If

            ' Non-numeric segments are skipped at the current level. For "abc.3.7" the first pass
            ' drops "abc", the second pass seeks 3, and the recursion then seeks 7 among the
            ' children.
            If IsNumeric(CurAddr) Then
                ' A numeric segment outside the Integer range makes CInt throw an
                ' OverflowException.
                Dim v As Integer = CInt(CurAddr)
                TopOpbject.SSeek(v)
                ' The recursion consumes the rest of the address one level deeper, so this level
                ' stops right after it.
                ZoneIn(TopOpbject.Children, tmpAddr)
                Exit Do
            End If
            ' Else TopOpbject stays where we left it
        Loop

    End Function

#End Region

End Class
