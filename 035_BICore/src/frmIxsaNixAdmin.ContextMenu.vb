' Sets the admin form's menus, toolbar buttons and ribbon controls to match the selected object,
' so each action is offered only where it applies to that object's type and state. ShowContextMenu
' first resets everything through HideAllMenus and clears the custom menu items and toolbar
' buttons left by the previous selection. It then sets visibility and enabled state from the
' object's interfaces, its concrete type, its recordset fields, the form Mode and product feature
' flags. Custom methods the object exposes become new elements of the mnuCustomX and mnuToolsX
' control arrays, and toolbar buttons where an image exists. A final pass copies menu state onto
' toolbar buttons and main-menu array elements, so the menus must be settled before it runs; the
' method reads the form fields Mode and moCopyInstructs and writes blnSelectedReportLocked.
Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' oBrowse is the selected object, or Nothing when nothing is selected; in that case only the
    ''' reset, the form-wide menus and the final sync passes run. lstX is only compared by reference
    ''' with lstDisplay, and ShowAggregateMenu directly sets the visibility of mnuAggregate. Nothing
    ''' is returned; all results are changes to controls.
    ''' </summary>
    Public Sub ShowContextMenu(ByRef oBrowse As PLLIB.IBrowsable, _
                           Optional ByRef lstX As Object = Nothing, _
                           Optional ShowAggregateMenu As Boolean = False)

        '-------------------------------------------------------------------
        ' Procedure Name: ShowContextMenu
        ' Purpose: Displays A context menu for the selected object on a particular control
        '------------------------------------------------------------------

        Dim mnuParent As System.Windows.Forms.ToolStripDropDownItem
        Dim mnu As System.Windows.Forms.ToolStripDropDownItem
        Dim intCol As Integer
        Dim lngCnt As Integer
        Dim varItem As Object
        Dim btn As System.Windows.Forms.ToolStripButton
        Dim oMoveable As PLLIB.IMoveable
        Dim ocm As PLLIB.ICustomMethods
        ' varMethods and strMethodCalls hold parallel arrays from the custom-methods object: the
        ' same index gives a method's display text and the call string kept in its Tag.
        Dim varMethods As Object
        Dim strMethodCalls As Object
        ' Reused three times: for the split list of custom toolbar keys, for the array of
        ' main-menu control arrays, and for the array of menu names disabled at the end.
        Dim varToolBars As Object
        Dim sCustomToolbarMenus As String
        Dim fTemp As Boolean
        ' Set only by the expression-type test in the first ribbon block and not read outside that
        ' block.
        Dim fSearchControl As Boolean
        ' True only when the call comes from the lstDisplay control; it then hides open, rename,
        ' refresh and the custom methods.
        Dim fSearchListBox As Boolean

        ' With Resume Next, a statement that raises, such as a failed cast, a missing recordset
        ' field or a call on a control that is Nothing, is skipped and the control keeps the state
        ' earlier statements gave it. Later statements still run.
        On Error Resume Next


        ' The reset comes first so that every setting below starts from the state HideAllMenus
        ' leaves rather than from the previous selection's.
        If oBrowse Is Nothing Then
            Call HideAllMenus(True, False, Nothing)
        Else
            Call HideAllMenus(True, True, Nothing)
        End If

        If Not lstX Is Nothing Then
            ' Is compares references, so only this exact list instance counts as the search list
            ' box, not another list of the same type.
            If lstX Is Me.lstDisplay Then
                fSearchListBox = True
            End If
        End If
        'let new style control know to disable itself..as if it was based on a procedure
        If Not CommandBars.FindControl(, 4016, , True) Is Nothing Then
            ' Enabled for everything except root, container-type and container objects; the
            ' expression and report checks below overwrite this for their own types. Each ribbon
            ' access in this method is guarded by an Is Nothing test, so a ribbon without that ID
            ' is left alone.
            CommandBars.FindControl(, 4016, , True).Enabled = Not TypeOf oBrowse Is CXLentRoot And Not TypeOf oBrowse Is CXLentConTyp And Not TypeOf oBrowse Is CXLentCon
            If TypeOf oBrowse Is CXLentExpr Then
                Dim oExpr As CXLentExpr
                oExpr = CastXExpr(oBrowse)
                fTemp = oExpr.IsPassThrougParam
                oExpr = CastXExpr(oBrowse)
                fSearchControl = oExpr.ExprTypeID = eExpressionTypes.eExcelExpr
                ' For an expression the control is enabled only when it is neither a pass-through
                ' parameter nor an Excel expression; e.g. a pass-through parameter of another type
                ' gives Not True And Not False, which is False.
                CommandBars.FindControl(, 4016, , True).Enabled = Not fTemp And Not fSearchControl
            Else
                fTemp = False
                fSearchControl = False
            End If

            If TypeOf oBrowse Is CXLentReport Then
                Dim oRte As CXLentReport
                oRte = CastXReport(oBrowse)
                If Not (oRte Is Nothing) Then
                    ' Cube reports, cube definitions and Excel link reports disable the control;
                    ' if the cast yields Nothing, the value from the type test above stays.
                    CommandBars.FindControl(, 4016, , True).Enabled = (Not oRte.IsCubeReport) And (Not oRte.IsCubeDefinition) And (Not oRte.IsExcelLinkReport)
                End If
                oRte = Nothing
            End If

        End If
        'also disable bits from ribbon as they kinda look odly available....
        If Not CommandBars.FindControl(, 3017, , True) Is Nothing Then
            ' Disabled for every call here; they are enabled again further down only when an
            ' object is selected, tenanting is allowed and the object is the root.
            CommandBars.FindControl(, 3017, , True).Enabled = False
        End If
        If Not CommandBars.FindControl(, 4037, , True) Is Nothing Then
            CommandBars.FindControl(, 4037, , True).Enabled = False
        End If

        ' The caller alone decides whether the aggregate menu shows.
        Me.mnuAggregate.Visible = ShowAggregateMenu

        'Delete Custom Menus and Custom Toolbar Menus
        'Start by deleting the current custom menu
        For intCol = Me.mnuCustomX.UBound To Me.mnuCustomX.LBound + 1 Step -1
            ' Unloads from the highest index down to one above the lower bound, so the base
            ' element is never removed; the custom-methods block loads new items after it at
            ' UBound + 1 and only hides it.
            Me.mnuCustomX.Unload(intCol)
        Next
        For intCol = Me.mnuToolsX.UBound To Me.mnuToolsX.LBound + 1 Step -1
            ' The tools array is trimmed the same way, keeping its base element.
            Me.mnuToolsX.Unload(intCol)
        Next
        ' Custom toolbar buttons are recognised by a non-empty Tag, which the custom-methods block
        ' sets. Their keys are gathered first and removed after the loop, because removing items
        ' from tlbMain.Items while enumerating it would invalidate the For Each.
        For Each varItem In Me.tlbMain.Items
            If Not varItem.Tag = "" Then
                If sCustomToolbarMenus <> "" Then sCustomToolbarMenus = sCustomToolbarMenus & ","
                ' ImageKey works as the removal key because those buttons get the same Name and
                ' ImageKey. With two buttons keyed A and B the string grows from A to A,B.
                sCustomToolbarMenus = sCustomToolbarMenus & varItem.ImageKey
            End If
        Next

        If sCustomToolbarMenus > "" Then
            ' Splitting A,B gives a two-element array, indexes 0 and 1, and each key is removed by
            ' name from the toolbar items.
            varToolBars = Split(sCustomToolbarMenus, ",")
            For lngCnt = LBound(varToolBars) To UBound(varToolBars)
                Me.tlbMain.Items.RemoveByKey((varToolBars(lngCnt)))
            Next
        End If

        ' The custom command array is trimmed to its base element as well.
        For intCol = Me.cmdCustCmd.UBound To Me.cmdCustCmd.LBound + 1 Step -1
            Me.cmdCustCmd.Unload(intCol)
        Next

        Me.mnuMainEdit.Visible = True
        Me.mnuMainHelp.Visible = True
        ' The instance and report main menus appear only in the history and run-reports modes
        ' respectively.
        Me.mnuMainInstance.Visible = (Mode = enumModes.eHistory)
        Me.mnuMainReport.Visible = (Mode = enumModes.eRunRepots)

        'collapse the internet menu if proxy settings dont make sense
        Me.mnuSwitchMetaData.Visible = (Not (gblnPastelLowVer Or gblnPastelHighVer Or _
                                                IsCalvefenVisionBIProduct() Or _
                                                IsVIPBIProduct() Or _
                                                IsPastelAuditorBIProduct() Or _
                                                IsBIEngine() Or _
                                                IsPastel2009BIProduct Or _
                                                IsPastelXpress2009BIProduct Or _
                                                IsEvdaviaWGE() Or _
                                                IsAllarixBI())) And _
                                        ProductSupportsChangeReposLocation
        ' Depends only on the product's update system, not on the selection.
        Me.mnuCentraliseUpdates.Visible = ProductUsesEvdaviaUpdateSystem

        Me.mnuProxy.Visible = Not IsAllarixBI()

        ' With nothing selected the whole per-object block is skipped, so all object-specific
        ' items keep the state HideAllMenus left.
        If oBrowse Is Nothing Then
            ' Do Nothing
        Else
            Me.mnuOpenExplore.Visible = Not fSearchListBox
            ' AllowObjectDelete is the general rule; for report entities and reports the
            ' statements below overwrite these same three settings.
            Me.mnuDelete.Visible = AllowObjectDelete(oBrowse)
            If Not CommandBars.FindControl(, 3025, , True) Is Nothing Then
                CommandBars.FindControl(, 3025, , True).Enabled = AllowObjectDelete(oBrowse)
            End If
            If Not CommandBars.FindControl(, 4018, , True) Is Nothing Then
                CommandBars.FindControl(, 4018, , True).Enabled = AllowObjectDelete(oBrowse)
            End If
            'if its a source container misconfigured earlier at runtime we cant remove it
            If TypeOf oBrowse Is CXLentRptEntity Then
                ' A report entity whose report_entity_type_id equals the source-container group
                ' cannot be deleted whatever AllowObjectDelete returned; for any other entity type
                ' the three settings become True.
                Me.mnuDelete.Visible = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("report_entity_type_id").Value = enumRptEntityGroups.eSourceContainer
                If Not CommandBars.FindControl(, 3025, , True) Is Nothing Then
                    CommandBars.FindControl(, 3025, , True).Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("report_entity_type_id").Value = enumRptEntityGroups.eSourceContainer
                End If
                If Not CommandBars.FindControl(, 4018, , True) Is Nothing Then
                    CommandBars.FindControl(, 4018, , True).Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("report_entity_type_id").Value = enumRptEntityGroups.eSourceContainer
                End If
            End If
            ' The add-children rule here and for 3006, 3008, 3011, 3023 and 3013 below enables the
            ' control for objects that accept children unless the object is the root in
            ' administrator mode. 3022, 4021, 3006, 3008 and 3011 are assigned again further down,
            ' and those later values are the ones left in place.
            If Not CommandBars.FindControl(, 3022, , True) Is Nothing Then
                'only the root allows you to add access groups
                CommandBars.FindControl(, 3022, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)
            End If
            ' In administrator mode, enabled only for container objects that accept children.
            If Not CommandBars.FindControl(, 4021, , True) Is Nothing Then
                'only the root allows you to add access groups
                CommandBars.FindControl(, 4021, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And TypeOf oBrowse Is CXLentContainer And Me.Mode = enumModes.eAdministrator
            End If
            If Not CommandBars.FindControl(, 3006, , True) Is Nothing Then
                'When I click on a report I can import a definition for it from XML
                'To import Instances and ItemRights for a specific report use MoveBetween - Import into your system
                If GIntegrator.FeatureSupport.ImportingReports Then
                    CommandBars.FindControl(, 3006, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)
                Else
                    ' Without report import support the control is hidden rather than disabled, so
                    ' it stays off the ribbon for every selection.
                    CommandBars.FindControl(, 3006, , True).Visible = False
                End If
            End If

            ' Visibility follows export support alone; the report branch later sets its enabled
            ' state.
            If Not CommandBars.FindControl(, 3007, , True) Is Nothing Then
                'When I click on a folder or a report I can export its definition and associated configuration for Instances, UserGroups and Resourses in XML
                'To export Instances and ItemRights for a specific report use MoveBetween - Export into your system.
                CommandBars.FindControl(, 3007, , True).Visible = GIntegrator.FeatureSupport.ExportingReports
            End If


            If Not CommandBars.FindControl(, 4034, , True) Is Nothing Then
                ' Shown only when the integrator supports direct query, whatever the selection.
                CommandBars.FindControl(, 4034, , True).Visible = GIntegrator.FeatureSupport.DirectQuery
            End If

            If Not CommandBars.FindControl(, 3008, , True) Is Nothing Then
                'Can't edit a user group if I select the root
                CommandBars.FindControl(, 3008, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)
            End If

            If Not CommandBars.FindControl(, 3011, , True) Is Nothing Then
                'One can move between admin objects only if there is some selected or highlighted
                CommandBars.FindControl(, 3011, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)
            End If
            If Not CommandBars.FindControl(, 3023, , True) Is Nothing Then
                'One can move between admin objects only if there is some selected or highlighted
                CommandBars.FindControl(, 3023, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)
            End If
            If Not CommandBars.FindControl(, 3013, , True) Is Nothing Then
                'One can move between admin objects only if there is some selected or highlighted
                CommandBars.FindControl(, 3013, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)
            End If
            If Not CommandBars.FindControl(, 4033, , True) Is Nothing Then
                'When I click on a folder can add users only or just as a new report
                If GIntegrator.FeatureSupport.ImportingReports Then
                    ' Needs a container object that accepts children, in administrator mode.
                    CommandBars.FindControl(, 4033, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And TypeOf oBrowse Is CXLentCon And Me.Mode = enumModes.eAdministrator
                Else
                    CommandBars.FindControl(, 4033, , True).Visible = False
                End If
            End If

            ' Hides the whole ribbon group, not only this control, when neither import nor export
            ' is supported.
            If Not CommandBars.FindControl(, 4031, , True) Is Nothing Then
                'When I click on a folder or a report I can export its definition and associated configuration for Instances, UserGroups and Resourses in XML
                'To export Instances and ItemRights for a specific report use MoveBetween - Export into your system.
                CommandBars.FindControl(, 4031, , True).RibbonGroup.Visible = GIntegrator.FeatureSupport.ImportingReports Or _
                                                                             GIntegrator.FeatureSupport.ExportingReports
            End If

            If Not CommandBars.FindControl(, 3008, , True) Is Nothing Then
                'Can't edit a user group if I select the root
                CommandBars.FindControl(, 3008, , True).Enabled = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)
            End If
            'only the root allows you to add access groups
            If Not CommandBars.FindControl(, 3022, , True) Is Nothing Then CommandBars.FindControl(, 3022, , True).Enabled = TypeOf oBrowse Is CXLentRoot
            ' These single-type rules replace the earlier add-children rules: 4021 through 4024 go
            ' to containers, 4025 to container types and 4026 and 4027 to container objects, while
            ' 3022 just above goes to the root only.
            If Not CommandBars.FindControl(, 4021, , True) Is Nothing Then CommandBars.FindControl(, 4021, , True).Enabled = TypeOf oBrowse Is CXLentContainer
            If Not CommandBars.FindControl(, 4027, , True) Is Nothing Then CommandBars.FindControl(, 4027, , True).Enabled = TypeOf oBrowse Is CXLentCon
            If Not CommandBars.FindControl(, 4022, , True) Is Nothing Then CommandBars.FindControl(, 4022, , True).Enabled = TypeOf oBrowse Is CXLentContainer
            If Not CommandBars.FindControl(, 4023, , True) Is Nothing Then CommandBars.FindControl(, 4023, , True).Enabled = TypeOf oBrowse Is CXLentContainer
            If Not CommandBars.FindControl(, 4024, , True) Is Nothing Then CommandBars.FindControl(, 4024, , True).Enabled = TypeOf oBrowse Is CXLentContainer
            If Not CommandBars.FindControl(, 4025, , True) Is Nothing Then CommandBars.FindControl(, 4025, , True).Enabled = TypeOf oBrowse Is CXLentConTyp
            If Not CommandBars.FindControl(, 4026, , True) Is Nothing Then CommandBars.FindControl(, 4026, , True).Enabled = TypeOf oBrowse Is CXLentCon
            If Not CommandBars.FindControl(, 4027, , True) Is Nothing Then CommandBars.FindControl(, 4027, , True).Enabled = TypeOf oBrowse Is CXLentCon
            If Not CommandBars.FindControl(, 3006, , True) Is Nothing Then
                'When I click on a report I can import a definition for it from XML
                'To import Instances and ItemRights for a specific report use MoveBetween - Import into your system
                'When I click on the root I can import a Subscriptions
                If GIntegrator.FeatureSupport.ImportingReports Then
                    ' With import support, enabled only for the root or a group, replacing the
                    ' earlier add-children rule for 3006.
                    CommandBars.FindControl(, 3006, , True).Enabled = TypeOf oBrowse Is CXLentRoot Or TypeOf oBrowse Is CXLentGroup

                Else

                    CommandBars.FindControl(, 3006, , True).Visible = False

                End If

            End If
            If Not CommandBars.FindControl(, 4020, , True) Is Nothing Then
                'related to auto lookup during spooling process.. only available on expressions
                If TypeOf oBrowse Is CXLentExpr Then
                    Dim oExpr As CXLentExpr
                    oExpr = CastXExpr(oBrowse)
                    ' MapNull turns a null CanDropDown into True, so an expression that supports
                    ' lookups and has no drop-down value keeps the control enabled.
                    CommandBars.FindControl(, 4020, , True).Enabled = oExpr.SupportLookups And MapNull(oExpr.CanDropDown, True)
                Else
                    CommandBars.FindControl(, 4020, , True).Enabled = False
                End If
            End If
            ' Final rule for 3008 and 3011: root only, replacing both earlier assignments.
            If Not CommandBars.FindControl(, 3008, , True) Is Nothing Then CommandBars.FindControl(, 3008, , True).Enabled = TypeOf oBrowse Is CXLentRoot
            If Not CommandBars.FindControl(, 3011, , True) Is Nothing Then CommandBars.FindControl(, 3011, , True).Enabled = TypeOf oBrowse Is CXLentRoot

            'I can add access groups to the root only
            Me.mnuAddChildren.Visible = TypeOf oBrowse Is PLLIB.IAddChildren And Not (TypeOf oBrowse Is CXLentRoot And Me.Mode = enumModes.eAdministrator)


            'Bug 357 I want to remove the ability to add user to the "All User" default group
            If TypeOf oBrowse Is CXLentRptEntityGrp Then  'All users group can't have subgroups
                ' The group with ID 1 cannot take new children; CInt needs a numeric ID, and if
                ' the conversion fails the statement is skipped by the error handler.
                mnuAddChildren.Visible = CInt(oBrowse.ID) <> 1
                If Not CommandBars.FindControl(, 3023, , True) Is Nothing Then CommandBars.FindControl(, 3023, , True).Enabled = CInt(oBrowse.ID) <> 1
                If Not CommandBars.FindControl(, 3013, , True) Is Nothing Then CommandBars.FindControl(, 3013, , True).Enabled = CInt(oBrowse.ID) <> 1
            End If
            If TypeOf oBrowse Is CXLentContainer Then  'cubbe join Items can't have subfolders
                ' Containers whose is_join value equals the cube container type hide add-children
                ' and disable 3023 and 3013.
                mnuAddChildren.Visible = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("is_join").Value = CXLentContainer.eContainerTypes.eCube
                If Not CommandBars.FindControl(, 3023, , True) Is Nothing Then CommandBars.FindControl(, 3023, , True).Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("is_join").Value = CXLentContainer.eContainerTypes.eCube
                If Not CommandBars.FindControl(, 3013, , True) Is Nothing Then CommandBars.FindControl(, 3013, , True).Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("is_join").Value = CXLentContainer.eContainerTypes.eCube
            End If

            If TypeOf oBrowse Is PLLIB.IAddChildren Then
                ' An object accepting children offers the add item only when it has a Children
                ' collection, so the item can be visible yet disabled.
                Me.mnuAddChildren.Enabled = Not (oBrowse.Children Is Nothing)
                If Not CommandBars.FindControl(, 3023, , True) Is Nothing Then CommandBars.FindControl(, 3023, , True).Enabled = Not (oBrowse.Children Is Nothing)
                If Not CommandBars.FindControl(, 3013, , True) Is Nothing Then CommandBars.FindControl(, 3013, , True).Enabled = Not (oBrowse.Children Is Nothing)
                ' These two assignments run last for 3023 and 3013, so for any object accepting
                ' children they decide the final state: enabled except on the root. Any False set
                ' above for such an object is replaced here.
                If Not CommandBars.FindControl(, 3023, , True) Is Nothing Then CommandBars.FindControl(, 3023, , True).Enabled = Not (TypeOf oBrowse Is CXLentRoot)
                If Not CommandBars.FindControl(, 3013, , True) Is Nothing Then CommandBars.FindControl(, 3013, , True).Enabled = Not (TypeOf oBrowse Is CXLentRoot)
            End If
            ' Copy, in the menu and on both ribbon controls, follows the ICopy interface alone.
            Me.mnuCopy.Visible = TypeOf oBrowse Is PLLIB.ICopy
            If Not CommandBars.FindControl(, 3019, , True) Is Nothing Then CommandBars.FindControl(, 3019, , True).Enabled = TypeOf oBrowse Is PLLIB.ICopy
            If Not CommandBars.FindControl(, 4012, , True) Is Nothing Then CommandBars.FindControl(, 4012, , True).Enabled = TypeOf oBrowse Is PLLIB.ICopy

            If TypeOf oBrowse Is PLLIB.IMoveable Then
                oMoveable = CastIMoveable(oBrowse)
                ' Move is offered when the object is moveable and its MoveableDisabled flag is
                ' off.
                Me.mnuMove.Visible = Not oMoveable.MoveableDisabled
                If Not CommandBars.FindControl(, 3020, , True) Is Nothing Then
                    CommandBars.FindControl(, 3020, , True).Enabled = Not CastIMoveable(oBrowse).MoveableDisabled
                End If
                If Not CommandBars.FindControl(, 4013, , True) Is Nothing Then
                    CommandBars.FindControl(, 4013, , True).Enabled = Not CastIMoveable(oBrowse).MoveableDisabled
                End If
            Else
                ' Objects that are not moveable hide the menu item and disable both ribbon move
                ' controls.
                Me.mnuMove.Visible = False
                If Not CommandBars.FindControl(, 3020, , True) Is Nothing Then CommandBars.FindControl(, 3020, , True).Enabled = False
                If Not CommandBars.FindControl(, 4013, , True) Is Nothing Then CommandBars.FindControl(, 4013, , True).Enabled = False
            End If
            If Not CommandBars.FindControl(, 3021, , True) Is Nothing Then CommandBars.FindControl(, 3021, , True).Enabled = False 'paste shortcut on ribbon. and the trouble is we dont supprot it
            If Not CommandBars.FindControl(, 4014, , True) Is Nothing Then CommandBars.FindControl(, 4014, , True).Enabled = False 'paste shortcut on ribbon. and the trouble is we dont supprot it

            ' Paste starts hidden and is shown only when something has been copied into
            ' moCopyInstructs and the selected object reports it can take that copy; 3021 and 4014
            ' otherwise stay disabled from the statements above.
            Me.mnuPaste.Visible = False
            If TypeOf oBrowse Is PLLIB.IPasteInto Then
                If Not moCopyInstructs Is Nothing Then
                    Me.mnuPaste.Visible = UpgradeSupport.PLLIBICast_definst.CastXPasteInto(oBrowse).CanPasteThis(moCopyInstructs)
                    If Not CommandBars.FindControl(, 3021, , True) Is Nothing Then CommandBars.FindControl(, 3021, , True).Enabled = UpgradeSupport.PLLIBICast_definst.CastXPasteInto(oBrowse).CanPasteThis(moCopyInstructs)
                    If Not CommandBars.FindControl(, 4014, , True) Is Nothing Then CommandBars.FindControl(, 4014, , True).Enabled = UpgradeSupport.PLLIBICast_definst.CastXPasteInto(oBrowse).CanPasteThis(moCopyInstructs)
                End If
            End If

            '######################### Custom Methods ####################################
            If TypeOf oBrowse Is PLLIB.ICustomMethods And Not fSearchListBox Then

                'Custom Code... for a example see ondesk
                ocm = UpgradeSupport.PLLIBICast_definst.CastXCustomMethods(oBrowse)
                ' The two lists are read once and the interface reference is released; the object
                ' is cast again inside the loop for toolbar images.
                varMethods = ocm.MethodDescList
                strMethodCalls = ocm.MethodCallList


                ocm = Nothing
                'Custom Code... for a example see ondesk
                If IsArray(varMethods) Then
                    ' Each index yields one mnuCustomX item, one mnuToolsX item and, when an image
                    ' is available, one toolbar button.
                    For lngCnt = LBound(varMethods) To UBound(varMethods)
                        ' The description is looked up through GResourceManager under the object's
                        ' type code with _FUNC appended; the result replaces the array entry and
                        ' is reused for both captions and the button tooltip.
                        varMethods(lngCnt) = GResourceManager(GetObjectTypeCode(oBrowse) & "_FUNC", varMethods(lngCnt), varMethods(lngCnt))

                        ' Both arrays grow by one, so UBound then addresses the element just
                        ' loaded.
                        Me.mnuCustomX.Load(Me.mnuCustomX.UBound + 1)
                        Me.mnuToolsX.Load(Me.mnuToolsX.UBound + 1)
                        mnuParent = Me.mnuCustomX.Item(Me.mnuCustomX.UBound)
                        mnu = Me.mnuToolsX.Item(Me.mnuToolsX.UBound)
                        With mnuParent
                            .Available = True
                            .Text = varMethods(lngCnt)
                            .Tag = strMethodCalls(lngCnt)
                            ' Renames by dropping the last character of the current name and
                            ' appending the 1-based position, so the first method's item ends in 1
                            ' and the third method's in 3.
                            .Name = .Name.Substring(0, .Name.Length - 1) & (lngCnt + 1)

                        End With
                        With mnu
                            .Available = True
                            .Text = varMethods(lngCnt)
                            .Tag = strMethodCalls(lngCnt)
                            .Name = .Name.Substring(0, .Name.Length - 1) & (lngCnt + 1)
                        End With
                        ' The new mnuCustomX element is added to the drop-down of the menu item
                        ' that owns the base element's drop-down, so it appears alongside the
                        ' template entry.
                        CType(CType(mnuCustomX.Item(0).Owner, System.Windows.Forms.ToolStripDropDownMenu).OwnerItem, System.Windows.Forms.ToolStripMenuItem).DropDownItems.Add(mnuParent)

                        ocm = UpgradeSupport.PLLIBICast_definst.CastXCustomMethods(oBrowse)
                        ' In the IDE, Resume Next is set again here and switched off after the
                        ' toolbar step, so from then on errors in the rest of the method are
                        ' raised to the caller instead of skipped. Outside the IDE the handler set
                        ' at the start stays in force.
                        If GSesh("RunningInIDE") Then On Error Resume Next
                        If ocm.UsesToolbar Then
                            ' The image list is keyed by method call, so a picture added on an
                            ' earlier selection is reused instead of being fetched again.
                            If Not Me.imgToolbar.Images.ContainsKey(strMethodCalls(lngCnt)) Then
                                If Not ocm.Item(strMethodCalls(lngCnt)) Is Nothing Then
                                    ' The picture returned by ocm.Item is converted to a .NET
                                    ' Image, added under the method call key, and the converted
                                    ' image is disposed when the Using block ends.
                                    Using Img As System.Drawing.Image = Microsoft.VisualBasic.Compatibility.VB6.Support.IPictureDispToImage(ocm.Item(strMethodCalls(lngCnt)))
                                        Me.imgToolbar.Images.Add(strMethodCalls(lngCnt), Img)
                                    End Using
                                End If
                            End If
                            ' A button is created only when an image exists under the method's
                            ' call key; methods without a picture get menu items but no button.
                            If Me.imgToolbar.Images.ContainsKey(strMethodCalls(lngCnt)) Then
                                btn = New System.Windows.Forms.ToolStripButton
                                btn.ImageKey = strMethodCalls(lngCnt)
                                btn.Name = strMethodCalls(lngCnt)

                                Me.tlbMain.Items.Add(btn)
                                btn.ToolTipText = varMethods(lngCnt)
                                ' The K prefix plus menu name gives a non-empty Tag, which is how
                                ' the cleanup at the start of the next call finds these buttons
                                ' and how the final toolbar sync skips them.
                                btn.Tag = "K" & mnuParent.Name
                            End If
                        End If
                        If GSesh("RunningInIDE") Then On Error GoTo 0

                        ' The interface is released on each pass and cast again on the next.
                        ocm = Nothing
                    Next
                    ' Once at least one custom item has been loaded, the base element serving as
                    ' template is hidden so only method items show.
                    If Me.mnuCustomX.UBound > 0 Then
                        Me.mnuCustomX(0).Visible = False
                        Me.mnuCustomX(0).Available = False
                    End If
                    Me.mnuCustom.Visible = True
                    Me.mnuCustom.Available = True
                    Me.mnuTools.Visible = True
                    Me.mnuTools.Available = True
                    ' The base element of the tools array is hidden in every case; only the loaded
                    ' items show.
                    Me.mnuToolsX(0).Visible = False
                    Me.mnuToolsX(0).Available = False
                Else
                    ' A method list that is not an array means no custom methods, so both parent
                    ' menus are hidden.
                    Me.mnuCustom.Visible = False
                    Me.mnuCustom.Available = False
                    Me.mnuTools.Visible = False
                    Me.mnuTools.Available = False
                    Me.mnuToolsX(0).Visible = False
                    Me.mnuToolsX(0).Available = False
                End If
            Else
                ' Objects without custom methods, and any selection from the search list box, hide
                ' both custom menus.
                Me.mnuCustom.Visible = False
                Me.mnuCustom.Available = False

                Me.mnuTools.Visible = False
                Me.mnuTools.Available = False
                Me.mnuToolsX(0).Visible = False
                Me.mnuToolsX(0).Available = False
            End If
            ' The caption joins two translations, the word Add and the translated child-type
            ' description, separated by a space.
            Me.mnuAddChildren.Text = TranslateCaption("Add", "FUNC") & " " & TranslateCaption(GetChildrenTypeDesc(oBrowse), "ENTITY")
            If TypeOf oBrowse Is CXLentReport Then
                ' Excel link reports cannot be run, and the related ribbon actions follow the same
                ' flag.
                Me.mnuRun.Visible = Not CastXReport(oBrowse).IsExcelLinkReport
                If Not CommandBars.FindControl(, 3027, , True) Is Nothing Then CommandBars.FindControl(, 3027, , True).Enabled = Not (CastXReport(oBrowse).IsExcelLinkReport)

                If Not CommandBars.FindControl(, 3015, , True) Is Nothing Then CommandBars.FindControl(, 3015, , True).Enabled = Not (CastXReport(oBrowse).IsExcelLinkReport)
                If Not CommandBars.FindControl(, 3014, , True) Is Nothing Then CommandBars.FindControl(, 3014, , True).Enabled = Not (CastXReport(oBrowse).IsExcelLinkReport)

                If Not CommandBars.FindControl(, 3007, , True) Is Nothing Then CommandBars.FindControl(, 3007, , True).Enabled = Not (CastXReport(oBrowse).IsExcelLinkReport)
                If Not CommandBars.FindControl(, 3009, , True) Is Nothing Then
                    ' Scheduling support decides between disabling and hiding, as import support
                    ' does for 3006.
                    If GIntegrator.FeatureSupport.SchedulingReports Then
                        CommandBars.FindControl(, 3009, , True).Enabled = Not (CastXReport(oBrowse).IsExcelLinkReport)
                    Else
                        CommandBars.FindControl(, 3009, , True).Visible = False
                    End If
                End If
                ' BICore builds take the Run, Lock and UnLock captions from the MAINMENU
                ' resources.
                If IsBICore() Then
                    Me.mnuRun.Text = GResourceManager("MAINMENU", "Run", "Run")
                    Me.mnuLock.Text = GResourceManager("MAINMENU", "Lock", "Lock")
                    Me.mnuUnLock.Text = GResourceManager("MAINMENU", "UnLock", "UnLock")
                End If

                ' Sample is withheld from cube reports, cube definitions and Excel link reports;
                ' most other report items exclude only cube definitions and Excel link reports.
                Me.mnuSample.Visible = Not (CastXReport(oBrowse).IsCubeReport Or CastXReport(oBrowse).IsCubeDefinition Or CastXReport(oBrowse).IsExcelLinkReport)
                If (Not (CommandBars.FindControl(, 3032, , True) Is Nothing)) Then
                    CommandBars.FindControl(, 3032, , True).Enabled = Not CastXReport(oBrowse).IsCubeReport And Not (CastXReport(oBrowse).IsCubeDefinition) And Not CastXReport(oBrowse).IsExcelLinkReport
                End If
                Me.mnuMakeTemplate.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                If Not CommandBars.FindControl(, 3029, , True) Is Nothing Then CommandBars.FindControl(, 3029, , True).Enabled = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                Me.mnuUnAssignTemplate.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                Me.mnuDesign.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                If Not CommandBars.FindControl(, 3028, , True) Is Nothing Then
                    CommandBars.FindControl(, 3028, , True).Enabled = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                End If
                Me.mnuSQL.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                Me.mnuLock.Visible = Not gblnExpressVer And Not CastXReport(oBrowse).IsExcelLinkReport
                If Not CommandBars.FindControl(, 3031, , True) Is Nothing Then
                    ' 3031, 3015 and 3014 copy the state of 3027, so 3027 must already be set;
                    ' 3027 is read without a Nothing check, so if it is absent the read fails and
                    ' the statement does not take effect.
                    CommandBars.FindControl(, 3031, , True).Enabled = CommandBars.FindControl(, 3027, , True).Enabled
                End If
                If Not CommandBars.FindControl(, 3015, , True) Is Nothing Then CommandBars.FindControl(, 3015, , True).Enabled = CommandBars.FindControl(, 3027, , True).Enabled
                If Not CommandBars.FindControl(, 3014, , True) Is Nothing Then CommandBars.FindControl(, 3014, , True).Enabled = CommandBars.FindControl(, 3027, , True).Enabled

                Me.mnuUnLock.Visible = Not gblnExpressVer And Not CastXReport(oBrowse).IsExcelLinkReport
                ' A provisional value; the report block near the end overwrites it from the Locked
                ' field.
                Me.blnSelectedReportLocked = Not gblnExpressVer And Not CastXReport(oBrowse).IsExcelLinkReport
                Me.mnuInfo.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                ' For BICore products other than Simply Accounting, creating the file also needs
                ' desktop viewer support; other products decide on the report flags alone.
                If IsBICore() And Not IsSimplyAccounting() Then
                    If GIntegrator.FeatureSupport.DeskTopViewer Then
                        If Not CommandBars.FindControl(, 3030, , True) Is Nothing Then
                            CommandBars.FindControl(, 3030, , True).Enabled = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                        End If
                        Me.mnuCreatePipFile.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport

                    Else
                        Me.mnuCreatePipFile.Visible = False
                        If Not CommandBars.FindControl(, 3030, , True) Is Nothing Then CommandBars.FindControl(, 3030, , True).Enabled = False
                    End If

                Else
                    Me.mnuCreatePipFile.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                    If Not CommandBars.FindControl(, 3030, , True) Is Nothing Then
                        CommandBars.FindControl(, 3030, , True).Enabled = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                    End If
                End If
                ' History is hidden for cube definitions and Excel link reports; its enabled state
                ' is set later from the session's logging setting.
                Me.mnuHistory.Visible = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                If Not CommandBars.FindControl(, 3034, , True) Is Nothing Then
                    CommandBars.FindControl(, 3034, , True).Enabled = Not CastXReport(oBrowse).IsCubeDefinition And Not CastXReport(oBrowse).IsExcelLinkReport
                End If

            Else
                ' Any selection that is not a report hides or disables every report-only item.
                Me.mnuRun.Visible = False
                If Not CommandBars.FindControl(, 3027, , True) Is Nothing Then CommandBars.FindControl(, 3027, , True).Enabled = False
                If Not CommandBars.FindControl(, 3015, , True) Is Nothing Then CommandBars.FindControl(, 3015, , True).Enabled = False
                If Not CommandBars.FindControl(, 3014, , True) Is Nothing Then CommandBars.FindControl(, 3014, , True).Enabled = False
                If Not CommandBars.FindControl(, 3007, , True) Is Nothing Then CommandBars.FindControl(, 3007, , True).Enabled = False
                If Not CommandBars.FindControl(, 3009, , True) Is Nothing Then
                    If GIntegrator.FeatureSupport.SchedulingReports Then
                        CommandBars.FindControl(, 3009, , True).Enabled = False
                    Else
                        CommandBars.FindControl(, 3009, , True).Visible = False
                    End If
                End If
                Me.mnuSample.Visible = False
                If Not CommandBars.FindControl(, 3032, , True) Is Nothing Then CommandBars.FindControl(, 3032, , True).Enabled = False
                Me.mnuMakeTemplate.Visible = False
                If Not CommandBars.FindControl(, 3029, , True) Is Nothing Then CommandBars.FindControl(, 3029, , True).Enabled = False

                Me.mnuUnAssignTemplate.Visible = False
                Me.mnuDesign.Visible = False
                If Not CommandBars.FindControl(, 3028, , True) Is Nothing Then CommandBars.FindControl(, 3028, , True).Enabled = False

                Me.mnuSQL.Visible = False

                Me.mnuLock.Visible = False
                ' Copies 3027, which was just disabled, so this also ends up False.
                If Not CommandBars.FindControl(, 3031, , True) Is Nothing Then CommandBars.FindControl(, 3031, , True).Enabled = CommandBars.FindControl(, 3027, , True).Enabled

                Me.mnuUnLock.Visible = False
                ' Non-report selections always leave the form's lock flag False.
                Me.blnSelectedReportLocked = False
                Me.mnuInfo.Visible = False
                Me.mnuCreatePipFile.Visible = False
                If Not CommandBars.FindControl(, 3030, , True) Is Nothing Then CommandBars.FindControl(, 3030, , True).Enabled = False
                Me.mnuHistory.Visible = False
                If Not CommandBars.FindControl(, 3034, , True) Is Nothing Then CommandBars.FindControl(, 3034, , True).Enabled = False


            End If

            ' Parse appears in the menu and on both ribbon controls only for IParseable objects.
            Me.mnuParse.Visible = TypeOf oBrowse Is PLLIB.IParseable
            If Not CommandBars.FindControl(, 3033, , True) Is Nothing Then CommandBars.FindControl(, 3033, , True).Enabled = TypeOf oBrowse Is PLLIB.IParseable
            If Not CommandBars.FindControl(, 4015, , True) Is Nothing Then CommandBars.FindControl(, 4015, , True).Enabled = TypeOf oBrowse Is PLLIB.IParseable
            ' Editable objects get Properties, except reports, groups and the root, which the next
            ' three statements exclude.
            Me.mnuProperties.Visible = TypeOf oBrowse Is PLLIB.IEditable
            If TypeOf oBrowse Is CXLentReport Then Me.mnuProperties.Visible = False
            If TypeOf oBrowse Is CXLentGroup Then Me.mnuProperties.Visible = False
            If TypeOf oBrowse Is CXLentRoot Then Me.mnuProperties.Visible = False
            ' Rename needs a renameable object and is never offered from the search list box.
            Me.mnuRename.Visible = IsObjectRenameable(oBrowse) And Not fSearchListBox
            If Not CommandBars.FindControl(, 3024, , True) Is Nothing Then CommandBars.FindControl(, 3024, , True).Enabled = IsObjectRenameable(oBrowse) And Not fSearchListBox
            If Not CommandBars.FindControl(, 4017, , True) Is Nothing Then CommandBars.FindControl(, 4017, , True).Enabled = IsObjectRenameable(oBrowse) And Not fSearchListBox
            ' oBrowse is declared as IBrowsable, so the type test holds for any selected object
            ' and refresh in effect depends only on fSearchListBox.
            Me.mnuRefresh.Visible = TypeOf oBrowse Is PLLIB.IBrowsable And Not fSearchListBox
            If Not CommandBars.FindControl(, 3026, , True) Is Nothing Then CommandBars.FindControl(, 3026, , True).Enabled = TypeOf oBrowse Is PLLIB.IBrowsable And Not fSearchListBox
            If Not CommandBars.FindControl(, 4019, , True) Is Nothing Then CommandBars.FindControl(, 4019, , True).Enabled = TypeOf oBrowse Is PLLIB.IBrowsable And Not fSearchListBox
            ' Moving to the next or previous item is never offered from this method.
            Me.mnuMoveNext.Visible = False
            Me.mnuMovePrevious.Visible = False
            Me.mnuOpen.Visible = TypeOf oBrowse Is CXLentInstance
            Me.mnuHelp.Visible = True
            Me.mnuAbout.Visible = True
            Me.mnuLibInfo.Visible = True

            If TypeOf oBrowse Is CXLentInstance Then
                ' An instance can be opened only when its Path field is non-empty; a null Path
                ' maps to an empty string and hides the item.
                Me.mnuOpen.Visible = MapNull(CType(oBrowse.RawData, ADOR._Recordset).Fields("Path").Value, "") > ""
            End If
            ' Tenanting permission comes from the integrator's feature support in BICore and from
            ' the session value otherwise.
            Dim fAllowObjectTenanting As Boolean
            If IsBICore() Then
                fAllowObjectTenanting = GIntegrator.FeatureSupport.Tenanting
            Else
                fAllowObjectTenanting = CBool(GSesh("AllowObjectTenanting"))
            End If
            If Not CommandBars.FindControl(, 3017, , True) Is Nothing Then CommandBars.FindControl(, 3017, , True).Visible = fAllowObjectTenanting
            If Not CommandBars.FindControl(, 4037, , True) Is Nothing Then CommandBars.FindControl(, 4037, , True).Visible = fAllowObjectTenanting

            ' Visible tenanting controls are enabled on the root only; 3017 is explicitly disabled
            ' when hidden, while 4037 keeps the disabled state set near the start.
            If Not CommandBars.FindControl(, 3017, , True) Is Nothing Then
                If CommandBars.FindControl(, 3017, , True).Visible Then
                    CommandBars.FindControl(, 3017, , True).Enabled = TypeOf oBrowse Is CXLentRoot
                Else
                    CommandBars.FindControl(, 3017, , True).Enabled = False
                End If
            End If
            If Not CommandBars.FindControl(, 4037, , True) Is Nothing Then
                If CommandBars.FindControl(, 4037, , True).Visible Then CommandBars.FindControl(, 4037, , True).Enabled = TypeOf oBrowse Is CXLentRoot
            End If


            'logic for new ribbon stuff
            If TypeOf oBrowse Is CXLentReport Then
                ' For reports the Locked field gates editing: delete, properties, lock, template
                ' and design actions are disabled while locked, and unlock is enabled only while
                ' locked.
                Me.mnuDelete.Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value
                If Not CommandBars.FindControl(, 3025, , True) Is Nothing Then CommandBars.FindControl(, 3025, , True).Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value
                If Not CommandBars.FindControl(, 4018, , True) Is Nothing Then CommandBars.FindControl(, 4018, , True).Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value
                ' The toolbar item is looked up by the name mnuDelete; if no such item exists the
                ' statement is skipped by the error handler.
                tlbMain.Items("mnuDelete").Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value
                Me.mnuProperties.Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value
                Me.mnuLock.Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value And _
                                                        Not gblnExpressVer
                ' Lock and unlock also require a version that is not express.
                Me.mnuUnLock.Enabled = CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value And _
                                                        Not gblnExpressVer
                ' Final value of the form's lock flag for a report: set only when the report is
                ' locked and the version is not express.
                Me.blnSelectedReportLocked = CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value And _
                                                         Not gblnExpressVer
                ' History availability follows the session's HistoryLogging setting rather than
                ' the lock.
                Me.mnuHistory.Enabled = GSesh("HistoryLogging")
                If Not CommandBars.FindControl(, 3034, , True) Is Nothing Then CommandBars.FindControl(, 3034, , True).Enabled = GSesh("HistoryLogging")
                ' Sub-query reports cannot be made into templates even when unlocked.
                Me.mnuMakeTemplate.Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value _
                                                And (oBrowse.TypeKEY <> "SubQueryReport")
                If Not CommandBars.FindControl(, 3029, , True) Is Nothing Then CommandBars.FindControl(, 3029, , True).Enabled = Not CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value _
                                                And (oBrowse.TypeKEY <> "SubQueryReport")
                ' Needs an output template: a null value maps to an empty string and a value of
                ' only spaces trims to length 0, and both disable the item.
                Me.mnuUnAssignTemplate.Enabled = Len(Trim(MapNull(CType(oBrowse.RawData, ADOR._Recordset).Fields("output_template").Value, ""))) <> 0 And _
                                                    Not (CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value)
                Me.mnuDesign.Enabled = Len(Trim(MapNull(CType(oBrowse.RawData, ADOR._Recordset).Fields("output_template").Value, ""))) <> 0 And _
                                                    Not (CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value)
                If Not CommandBars.FindControl(, 3028, , True) Is Nothing Then CommandBars.FindControl(, 3028, , True).Enabled = Len(Trim(MapNull(CType(oBrowse.RawData, ADOR._Recordset).Fields("output_template").Value, ""))) <> 0 And _
                                                    Not (CType(oBrowse.RawData, ADOR._Recordset).Fields("Locked").Value)
            End If
        End If
        ' Each main control array shows its base element only while nothing is loaded above it,
        ' that is when UBound is 0.
        mnuMainEditX.Item(mnuMainEditX.LBound).Visible = mnuMainEditX.UBound = 0
        mnuMainReportX.Item(mnuMainReportX.LBound).Visible = mnuMainReportX.UBound = 0
        mnuMainHelpX.Item(mnuMainHelpX.LBound).Visible = mnuMainHelpX.UBound = 0
        mnuMainInstanceX.Item(mnuMainInstanceX.LBound).Visible = mnuMainInstanceX.UBound = 0
        mnuEdit.Visible = False
        mnuHelpRoot.Visible = False
        ' Standard toolbar buttons, with an image key and an empty Tag, copy the enabled state and
        ' text of the menu item named by their image key; custom buttons carry a Tag and are
        ' skipped.
        For Each varItem In Me.tlbMain.Items
            If varItem.ImageKey <> "" And varItem.Tag = "" Then
                mnu = Me.FindMenuItem(varItem.ImageKey)
                If Not mnu Is Nothing Then
                    ' A button is enabled only when its menu item is both enabled and available;
                    ' e.g. an enabled item that is not available disables the button.
                    varItem.Enabled = mnu.Enabled And mnu.Available
                    varItem.ToolTipText = mnu.Text
                End If

            End If
        Next

        ' The same sync for elements above the base of the three main control arrays, where the
        ' Tag names the menu item to follow; elements with an empty Tag keep their state.
        varToolBars = New Object() {mnuMainEditX, mnuMainReportX, mnuMainInstanceX}
        For lngCnt = LBound(varToolBars) To UBound(varToolBars)
            For intCol = varToolBars(lngCnt).LBound + 1 To varToolBars(lngCnt).UBound
                mnuParent = varToolBars(lngCnt)(intCol)
                If Not mnuParent.Tag = "" Then
                    mnu = FindMenuItem(mnuParent.Tag)
                    If Not mnu Is Nothing Then
                        mnuParent.Enabled = mnu.Enabled And mnu.Available
                        mnuParent.ToolTipText = mnu.Text
                    End If
                End If
            Next
        Next
        ' These four menu items are disabled at the end of every call, after both sync passes have
        ' run.
        varToolBars = New Object() {"mnuMoveNext", "mnuMovePrevious", "mnuSQL", "mnuInfo"}
        For lngCnt = 0 To UBound(varToolBars)
            mnu = FindMenuItem(varToolBars(lngCnt))
            If Not mnu Is Nothing Then
                mnu.Enabled = False
            End If
        Next

        'now remove toolbar dependencaies as they aint implmented for ribbon
        If IsRibbonAsOpposedToOldToolbarInUse() Then
            ' When the ribbon is in use, the old toolbar and the menus the ribbon duplicates are
            ' hidden whatever the selection, overriding the settings above.
            tlbMain.Visible = False
            mnuFile.Visible = False
            mnuEdit.Visible = False
            mnuMainEdit.Visible = False
            mnuMainReport.Visible = False
            mnuTools.Visible = False
            mnuHelp.Visible = False
            mnuWindow.Visible = False
            mnuCustom.Visible = False
            mnuMainHelp.Visible = False
            mnuSample.Visible = False
            ' In ribbon mode the template item keeps the visibility set above but gets a fixed
            ' caption.
            mnuMakeTemplate.Text = "Save Excel Template"
            mnuRefresh.Visible = False
        End If

    End Sub


End Class
