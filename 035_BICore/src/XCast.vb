' Provides identity casts for the CXLent browsable classes and several interfaces, a factory that
' builds an empty instance from a class name, and the routines that copy browsable entities.
' XGetCopyInstructObject packs a fresh instance, positioned on the caller's record, into a
' CCopyInstructions. XCloneObject takes those instructions and duplicates that record under a new
' parent through CloneDataNewParent. It then copies children: report entities are copied row by
' row, and other types by recursion. CloneDataNewParent appends copies of recordset rows,
' rewriting the parent, name, timestamp, sequence and file-path columns. CastToRealType maps an
' IBrowsable back to its class through the same casts.
Imports PLLIB

Module XCast

    ''' <summary>
    ''' Each CastX function returns its argument unchanged. The type check happens in the caller's
    ''' CType conversion, so a mismatched object fails there, before the call is made. None of them
    ''' assigns to the ByRef parameter.
    ''' </summary>
    Function CastXCon(ByRef OBrowsable As CXLentCon) As CXLentCon
        Return OBrowsable
    End Function

    Function CastXConTyp(ByRef OBrowsable As CXLentConTyp) As CXLentConTyp
        Return OBrowsable
    End Function

    Function CastXContainer(ByRef OBrowsable As CXLentContainer) As CXLentContainer
        Return OBrowsable
    End Function

    Function CastXExpr(ByRef OBrowsable As CXLentExpr) As CXLentExpr
        Return OBrowsable
    End Function

    Function CastXGroup(ByRef OBrowsable As CXLentGroup) As CXLentGroup
        Return OBrowsable
    End Function

    Function CastXReport(ByRef OBrowsable As CXLentReport) As CXLentReport
        Return OBrowsable
    End Function

    Function CastXRoot(ByRef OBrowsable As CXLentRoot) As CXLentRoot
        Return OBrowsable
    End Function

    Function CastXRptEntity(ByRef OBrowsable As CXLentRptEntity) As CXLentRptEntity
        Return OBrowsable
    End Function

    Function CastXRptEntityGrp(ByRef OBrowsable As CXLentRptEntityGrp) As CXLentRptEntityGrp
        Return OBrowsable
    End Function

    Function CastXSchema(ByRef OBrowsable As CXLentSchema) As CXLentSchema
        Return OBrowsable
    End Function

    Function CastXPickEntry(ByRef OBrowsable As CXLentPickEntry) As CXLentPickEntry
        Return OBrowsable
    End Function

    Function CastXPickList(ByRef OBrowsable As CXLentPickList) As CXLentPickList
        Return OBrowsable
    End Function

    Function CastXInstance(ByRef OBrowsable As CXLentInstance) As CXLentInstance
        Return OBrowsable
    End Function

    Function CastXOperator(ByRef OBrowsable As CXLentOperator) As CXLentOperator
        Return OBrowsable
    End Function

    Function CastXCompany(ByRef OBrowsable As CXLentCompany) As CXLentCompany
         Return OBrowsable
    End Function

    ''' <summary>
    ''' The interface casts work the same way: the caller's CType does the conversion, and the
    ''' function only hands back the reference typed as the interface.
    ''' </summary>
    Function CastIMoveable(ByRef OBrowsable As IMoveable) As IMoveable
        Return OBrowsable
    End Function

    Function CastIPermissionCheck(ByRef OBrowsable As IPermissionCheck) As IPermissionCheck
        Return OBrowsable
    End Function

    Function CastIDeleteOwnMessage(ByRef OBrowsable As IDeleteOwnMessage) As IDeleteOwnMessage
        Return OBrowsable
    End Function

    Function CastISnapOkToGo(ByRef OBrowsable As ISnapOkToGo) As ISnapOkToGo
        Return OBrowsable
    End Function

    Function CastISnapChooseIcon(ByRef OBrowsable As ISnapChooseIcon) As ISnapChooseIcon
        Return OBrowsable
    End Function

    Function CastISnapCheckUIDetails(ByRef OBrowsable As ISnapCheckUIDetails) As ISnapCheckUIDetails
        Return OBrowsable
    End Function

    ''' <summary>
    ''' Callers pass TypeName of an existing object, so a copy starts as a new, empty object of the
    ''' same class. Only the fifteen names listed are accepted. Any other name, including the
    ''' interface names cast above, reaches Err.Raise, so the function never returns Nothing for an
    ''' unknown class.
    ''' </summary>
    Function XNewObject(ByVal CLASSID As String) As Object
        Select Case CLASSID
            Case "CXLentCon"
                XNewObject = New CXLentCon
            Case "CXLentConTyp"
                XNewObject = New CXLentConTyp
            Case "CXLentContainer"
                XNewObject = New CXLentContainer
            Case "CXLentExpr"
                XNewObject = New CXLentExpr
            Case "CXLentGroup"
                XNewObject = New CXLentGroup
            Case "CXLentReport"
                XNewObject = New CXLentReport
            Case "CXLentRoot"
                XNewObject = New CXLentRoot
            Case "CXLentRptEntity"
                XNewObject = New CXLentRptEntity
            Case "CXLentRptEntityGrp"
                XNewObject = New CXLentRptEntityGrp
            Case "CXLentSchema"
                XNewObject = New CXLentSchema
            Case "CXLentInstance"
                XNewObject = New CXLentInstance
            Case "CXLentOperator"
                XNewObject = New CXLentOperator
            Case "CXLentCompany"
                XNewObject = New CXLentCompany
            Case "CXLentPickList"
                XNewObject = New CXLentPickList
            Case "CXLentPickEntry"
                XNewObject = New CXLentPickEntry
            Case Else
                Err.Raise(vbObjectError, "XNewObject", "Unsupported Object [" & CLASSID & "] Requested.")
        End Select
    End Function

    ''' <summary>
    ''' Returns the entity ID of the new copy. The whole chain of recursive and union-child copies
    ''' is driven by this one call. ObjectClone must already be positioned on the source record, as
    ''' XGetCopyInstructObject leaves it.
    ''' </summary>
    Public Function XCloneObject(ByRef CopyInstructs As CCopyInstructions, ByRef oReceiverParent As IBrowsable, Optional ByVal NewName As String = "", Optional ByVal NameTemplateWithReportName As Boolean = False) As Integer
        Dim oCastObject As IBrowsable
        Dim newEntityID As Integer
        Dim oBrowse As IBrowsable
        Dim HoldingChildEntityID As Integer
        Dim RepDefEntityID As Integer
        Dim bIsCubeDef As Boolean
        Dim lIDX As Short
        Dim vChildArray As Object
        Dim oChildReport As IBrowsable
        Dim lNewChildEntityID As Integer
        Dim oCopyInstruct As CCopyInstructions
        Dim UnlockOnCopy As Boolean
        Dim IsStandardRep As Boolean
        Dim oRep As CXLentReport


        ' A fresh instance of the source's class, refreshed and positioned on the source ID, makes
        ' its RawData current row the row to duplicate. For reports the override flag is set
        ' before Refresh, so it is in effect when the data is loaded and searched.
        oCastObject = CType(XNewObject(TypeName(CopyInstructs.ObjectClone)), IBrowsable)
        If TypeOf oCastObject Is CXLentReport Then
            oRep = XCast.CastXReport(CType(oCastObject, CXLentReport))
            oCastObject = oRep
            oRep.OverRideHiddenReportsFlag = True
        End If
        oCastObject.Refresh()
        oCastObject.SSeek(CopyInstructs.ObjectClone.ID)
        ' With ThisRecordOnly True only the current row is copied, and ReturnLastAddedID True
        ' returns its new ID. The column named by ParentContainerIDName gets the receiver's ID. A
        ' non-empty NewName replaces the "name" column. OldParentID -1 is not used unless levels
        ' are requested.
        newEntityID = CloneDataNewParent(CType(oCastObject.RawData, ADODB.Recordset), -1, oReceiverParent.ID, CopyInstructs.ParentContainerIDName, True, True, NewName, "name", Nothing, "", False, NameTemplateWithReportName)


        ' A second instance under the receiver, positioned on the new row, stands for the copy. It
        ' is the parent passed to the recursive child copies in the non-report branch.
        oBrowse = CType(XNewObject(TypeName(CopyInstructs.ObjectClone)), IBrowsable)
        oBrowse.Parent = oReceiverParent
        If TypeOf oBrowse Is CXLentReport Then
            oRep = XCast.CastXReport(CType(oBrowse, CXLentReport))
            oBrowse = oRep
            oRep.OverRideHiddenReportsFlag = True
        End If
        oBrowse.Refresh()
        oBrowse.SSeek(newEntityID)

        XCloneObject = newEntityID

        ' UnlockOnCopy is set only for a report when feature 35 is supported and both the locked
        ' and unlock_report_on_copy fields are non-zero. MapNull makes a null field count as 0.
        If modFeatureSuport.FeatureSupported(35) And TypeOf CopyInstructs.ObjectClone Is CXLentReport Then
            If MapNull(CType(CopyInstructs.ObjectClone.RawData, ADOR._Recordset).Fields.Item("locked").Value, 0) <> 0 And MapNull(CType(CopyInstructs.ObjectClone.RawData, ADOR._Recordset).Fields.Item("unlock_report_on_copy").Value, 0) <> 0 Then
                UnlockOnCopy = True
            End If
        End If

        ' Any report gets IsStandardRep when feature 48 is supported. This leads to the
        ' UpdateReportTypeDetails call after the children are copied.
        If modFeatureSuport.FeatureSupported(48) And TypeOf CopyInstructs.ObjectClone Is CXLentReport Then
            IsStandardRep = True
        End If
        ' Children are copied only for eCopyChildrenAlso. A third instance, placed under the
        ' source's own parent and positioned on the source ID, exposes the source's Children
        ' collection for enumeration.
        If CopyInstructs.CopyChildOption = eCopyChildOptions.eCopyChildrenAlso Then
            oCastObject = CType(XNewObject(TypeName(CopyInstructs.ObjectClone)), IBrowsable)
            oCastObject.Parent = CopyInstructs.ObjectClone.Parent
            If TypeOf oCastObject Is CXLentReport Then
                oRep = XCast.CastXReport(CType(oCastObject, CXLentReport))
                oCastObject = oRep
                oRep.OverRideHiddenReportsFlag = True
            End If
            oCastObject.Refresh()
            oCastObject.SSeek(CopyInstructs.ObjectClone.ID)
            If TypeOf CopyInstructs.ObjectClone Is CXLentReport Then
                oRep = XCast.CastXReport(CType(oCastObject, CXLentReport))
                oCastObject = oRep
                ' Consolidation, DB-cloner, ETL-script and Excel-link reports skip the entity
                ' copy, but they still go through the group assignment below.
                If Not oRep.IsConsolidationReport And Not oRep.IsDBCloner And Not oRep.IsETLScript And Not oRep.IsExcelLinkReport Then
                    With oCastObject.Children
                        .Parent = oCastObject
                        .Refresh()
                        .MoveFirst()
                        While Not .EOF
                            ' Inside the With, .Children is the child collection of the current
                            ' child row. It is re-parented and refreshed on each pass, so its
                            ' RawData holds that row's own children before they are cloned.
                            .Children.Parent = oCastObject.Children
                            .Children.Refresh()

                            Dim oRepClone As CXLentReport = XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport))
                            ' Rows are cloned with report_id changed from the source report's ID
                            ' to the new ID, with ThisRecordOnly False. For a cube definition,
                            ' only dimension-type rows are cloned with CubeDimensionLevelsRequired
                            ' True, so their level rows come along with them.
                            If oRepClone.IsCubeDefinition Then

                                bIsCubeDef = True
                                If Not .Children.NoData Then
                                    If CType(.Children.RawData, ADOR._Recordset).Fields.Item("report_entity_type_id").Value = enumRptEntityGroups.eCubeDefDimension Then
                                        HoldingChildEntityID = .Children.ID
                                        RepDefEntityID = CloneDataNewParent(CType(.Children.RawData, ADODB.Recordset), CopyInstructs.ObjectClone.ID, newEntityID, "report_id", True, False, "", "name", Nothing, "", True, NameTemplateWithReportName)
                                    Else
                                        CloneDataNewParent(CType(.Children.RawData, ADODB.Recordset), CopyInstructs.ObjectClone.ID, newEntityID, "report_id", False, False, "", "name", Nothing, "", False, NameTemplateWithReportName)
                                    End If
                                End If
                            Else
                                CloneDataNewParent(CType(.Children.RawData, ADODB.Recordset), CopyInstructs.ObjectClone.ID, newEntityID, "report_id", False, False, "", "name", Nothing, "", False, NameTemplateWithReportName)
                            End If
                            .MoveNext()
                        End While
                    End With
                End If
                ' Switch tests the condition/value pairs in order and returns the value paired
                ' with the first True condition. The launch-mode checks come first: in OLAP mode
                ' every report goes to eOLAPDef, and in ETL or client mode to eReport. Otherwise
                ' only a cube definition maps to eOLAPDef, and the final True makes eReport the
                ' default. Switch evaluates every argument, so each IsX property is read whichever
                ' pair matches.
                AssignToGroup(oReceiverParent.ID, newEntityID, Switch(eLaunchMode = eRunMode.eOLAP, CXLentGroup.enumGroupEntities.eOLAPDef,
                                        eLaunchMode = eRunMode.eETL, CXLentGroup.enumGroupEntities.eReport,
                                        eLaunchMode = eRunMode.eClient, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsStandardReport, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsUnionReport, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsSubQueryReport, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsConsolidationReport, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsCubeReport, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsExcelLinkReport, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsDBCloner, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsDataPump, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsETLScript, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsETLPackage, CXLentGroup.enumGroupEntities.eReport,
                                        XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsCubeDefinition, CXLentGroup.enumGroupEntities.eOLAPDef,
                                        True, CXLentGroup.enumGroupEntities.eReport))

            Else

                ' For non-report types, each child that implements ICopy builds its own copy
                ' instructions and is cloned recursively under oBrowse, the new copy, with no new
                ' name. Its own CopyChildOption decides whether the recursion goes deeper.
                ' Children not implementing ICopy are skipped.
                With oCastObject.Children
                    .Parent = oCastObject
                    .Refresh()
                    If Not .NoData Then
                        .MoveFirst()
                        While Not .EOF
                            If TypeOf oCastObject.Children Is ICopy Then
                                Dim CopyInstructsChild As CCopyInstructions = PLLIBICast_definst.CastXCopy(CType(oCastObject.Children, ICopy)).CopyInstructs
                                XCloneObject(CopyInstructsChild, oBrowse, "", False)
                            End If
                            .MoveNext()
                        End While
                    End If
                End With
            End If
        End If

        ' The cube file name comes from NewName, so NewName "Sales" gives "Sales.cub" for the new
        ' definition.
        If bIsCubeDef Then
            UpdateCubeFileForDefinition(newEntityID, NewName & ".cub")
        End If

        If IsStandardRep Then
            UpdateReportTypeDetails(newEntityID, "", 1)
        End If

        ' The union-children copy runs only inside this UnlockOnCopy branch. Each child report is
        ' cloned under the receiver parent, not under the new report. Then UpdateUnionRepChildLink
        ' swaps the old child ID for the new one in the new report's link.
        If UnlockOnCopy Then
            UpdateReportAsUnLockedForUnlockOnCopy(newEntityID)
            'copy union report children as well....
            If XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)).IsUnionReport Then
                'If not yet realised, the union report children are stored via a delimited string in the parent's link_to_id property
                vChildArray = GetUnionQueryChildren(XCast.CastXReport(CType(CopyInstructs.ObjectClone, CXLentReport)), "entity_id")


                ' vChildArray must be an array for LBound and UBound. Each element is converted
                ' with CInt into the ID of the child report to copy.
                For lIDX = LBound(vChildArray) To UBound(vChildArray)
                    oChildReport = GetReport(CInt(vChildArray(lIDX)))
                    oCopyInstruct = PLLIBICast_definst.CastXCopy(CType(oChildReport, ICopy)).CopyInstructs
                    lNewChildEntityID = XCloneObject(oCopyInstruct, oReceiverParent, "", False)
                    'update the link_to_id - also delimited string
                    UpdateUnionRepChildLink(newEntityID, CInt(vChildArray(lIDX)), lNewChildEntityID)
                Next
                oCopyInstruct = Nothing
                oChildReport = Nothing
                On Error GoTo 0
            End If

        End If
        oRep = Nothing
    End Function

    ''' <summary>
    ''' Builds the instructions XCloneObject consumes. ObjectClone is a new instance of the caller's
    ''' class, under the caller's parent and positioned on the caller's ID, so it is a separate
    ''' object from oBrowseCaller. XCloneObject later reads its ID, Parent and RawData.
    ''' </summary>
    Public Function XGetCopyInstructObject(ByRef oBrowseCaller As IBrowsable, ByRef CopyToOption As eCopyToOption, ByRef CopyChildOption As eCopyChildOptions, ByVal ParentContainerIDNAme As String) As CCopyInstructions
        Dim newObjectClone As New CCopyInstructions
        Dim newbrowsable As IBrowsable
        Dim oBrowsable As IBrowsable
        Dim oRep As CXLentReport
        newbrowsable = CType(XNewObject(TypeName(oBrowseCaller)), IBrowsable)
        ' oBrowsable and newbrowsable refer to the same object. Positioning it through oBrowsable
        ' also positions the object stored in ObjectClone, and releasing oBrowsable leaves
        ' newbrowsable intact.
        oBrowsable = PLLIBICast_definst.CastXBrowsable(newbrowsable)
        oBrowsable.Parent = oBrowseCaller.Parent
        If TypeOf newbrowsable Is CXLentReport Then
            oRep = XCast.CastXReport(CType(newbrowsable, CXLentReport))
            newbrowsable = oRep
            oRep.OverRideHiddenReportsFlag = True
        End If
        oBrowsable.Refresh()
        oBrowsable.SSeek(oBrowseCaller.ID)
        oBrowsable = Nothing
        With newObjectClone
            .CopyChildOption = CopyChildOption
            .CopyToOption = CopyToOption
            .ObjectClone = newbrowsable
            .ParentContainerIDName = ParentContainerIDNAme
        End With
        XGetCopyInstructObject = newObjectClone
        newObjectClone = Nothing
    End Function

''' <summary>
''' Reads the rows into an array, then appends one new row per source row to the same recordset.
''' Values are copied column by column, with special handling for the parent, value, name,
''' timestamp, sequence and file columns. Returns the ID of the last added row when
''' ReturnLastAddedID is set, otherwise 0.
''' </summary>
Public Function CloneDataNewParent(ByRef data As ADODB.Recordset, ByVal OldParentID As Integer, ByVal NewParentID As Integer, ByVal ParentFieldName As String, ByVal ReturnLastAddedID As Boolean, ByVal ThisRecordOnly As Boolean, Optional ByVal NewName As String = "", Optional ByVal NameFieldName As String = "name", Optional ByVal NewValue1 As Object = Nothing, Optional ByVal Value1FieldName As String = "", Optional ByVal CubeDimensionLevelsRequired As Boolean = False, Optional ByVal NameTemplateWithReportName As Boolean = False) As Integer
        Dim vData As Object
        Dim lCurrColumn As Integer
        Dim lCurrRow As Integer
        Dim oCol As ADODB.Field
        Dim lNewEntityID As Integer
        Dim lOldEntityID As Integer
        Dim sUnique As String
        Dim vOutputTemplatePath As String
        Dim sFileName As String
        Dim sFilePath As String
        If ThisRecordOnly Then
            ' The filter keeps only the row whose ID matches the current row, so GetRows reads
            ' that single row.
            data.Filter = "id = " & data.Fields("ID").Value
        End If

        If Not (data.EOF And data.BOF) Then
            ' GetRows reads from the current record to the end and returns an array indexed
            ' (column, row). For example, 3 rows of 5 fields give vData(0 To 4, 0 To 2).
            vData = data.GetRows()


            For lCurrRow = LBound(vData, 2) To UBound(vData, 2)
                data.AddNew()
                For lCurrColumn = LBound(vData, 1) To UBound(vData, 1)
                    ' The column index doubles as the Fields index, because GetRows lays out
                    ' columns in Fields order.
                    oCol = data.Fields.Item(lCurrColumn)
                    ' Tests run in order, so the parent field wins over every other rule. For
                    ' example, if ParentFieldName were "name", the name column would get the
                    ' parent ID, not NewName.
                    If LCase(oCol.Name) = LCase(ParentFieldName) Then
                        data.Fields.Item(ParentFieldName).Value = NewParentID
                    ElseIf LCase(oCol.Name) = LCase(Value1FieldName) Then
                        data.Fields.Item(Value1FieldName).Value = NewValue1
                    ElseIf LCase(oCol.Name) = "id" Then
                        ' The id column is not written to the new row; the database assigns the
                        ' new ID on Update. The old ID is kept for the cube-level query below.
                        lOldEntityID = vData(lCurrColumn, lCurrRow)
                    ElseIf LCase(oCol.Name) = "mod_dt_stamp" Then
                    ElseIf LCase(oCol.Name) = "add_dt_stamp" Then
                        ' add_dt_stamp gets the current time. The mod_dt_stamp branch just above
                        ' assigns nothing, so that column is left unset in the new row.
                        data.Fields.Item(oCol.Name).Value = Now()
                    ElseIf LCase(oCol.Name) = "sequence_id" Then
                        ' Each copied row calls GetMaxSequenceID again. If the maximum is 40, this
                        ' row gets 41.
                        data.Fields.Item(oCol.Name).Value = GetMaxSequenceID() + 1
                    ElseIf LCase(oCol.Name) = LCase(NameFieldName) Then
                        If NewName > "" Then
                            ' NewName is cut to the column's defined size. With a size of 10,
                            ' "Quarterly Sales" is stored as "Quarterly ".
                            data.Fields.Item(oCol.Name).Value = Left(NewName, oCol.DefinedSize)
                        Else
                            data.Fields.Item(oCol.Name).Value = vData(lCurrColumn, lCurrRow)
                        End If
                    ElseIf LCase(oCol.Name) = "cube_file" Then
                        ' The stored cube path is split into directory and file name. The new name
                        ' starts as "Copy of " plus the file name, and UserSpecifyNewTemplate is
                        ' asked for another name until no file of that name exists. Only the field
                        ' is set; no file is copied. With an empty file name the field stays
                        ' unassigned.
                        vOutputTemplatePath = StripPathFromFile(MapNull(vData(lCurrColumn, lCurrRow), ""))
                        sFileName = StripFileFromPath(MapNull(vData(lCurrColumn, lCurrRow), ""))

                        If sFileName > "" Then
                            sFilePath = "Copy of " & sFileName
                            sUnique = vOutputTemplatePath & sFilePath

                            Do While DoesFileExist(sUnique, False)
                                sFilePath = UserSpecifyNewTemplate(sFilePath)
                                sUnique = vOutputTemplatePath & sFilePath
                            Loop

                            data.Fields.Item(oCol.Name).Value = sUnique
                        End If
                    ElseIf LCase(oCol.Name) = "output_template" Then
                        'Need to make sure unique name
                        If GSesh("AbsolutePathing") Then
                            ' With absolute pathing the directory comes from the session's
                            ' DefaultTemplatePath, and the whole stored value is treated as the
                            ' file name. Otherwise the stored path is split into directory and
                            ' file.
                            vOutputTemplatePath = CStr(GSesh("DefaultTemplatePath"))
                            sFileName = MapNull(vData(lCurrColumn, lCurrRow), "")
                        Else
                            vOutputTemplatePath = StripPathFromFile(MapNull(vData(lCurrColumn, lCurrRow), ""))
                            sFileName = StripFileFromPath(MapNull(vData(lCurrColumn, lCurrRow), ""))
                        End If
                        If sFileName > "" Then
                            ' With NameTemplateWithReportName, the template takes NewName plus the
                            ' original extension, so NewName "Budget" with "rep.xlsx" gives Budget
                            ' and that extension. Otherwise the name is "Copy of rep.xlsx". Both
                            ' then go through the same uniqueness loop.
                            If NameTemplateWithReportName Then
                                sFilePath = NewName & "." & GetFileExtension(sFileName)
                            Else
                                sFilePath = "Copy of " & sFileName
                            End If
                            sUnique = vOutputTemplatePath & sFilePath
                            Do While DoesFileExist(sUnique, False)
                                sFilePath = UserSpecifyNewTemplate(sFilePath)
                                sUnique = vOutputTemplatePath & sFilePath
                            Loop
                            ' The template file is copied only when the source file exists, with
                            ' up to 5 attempts. The field then gets just the file name under
                            ' absolute pathing, or the full path otherwise. If the source is
                            ' missing, the field is left unassigned. An empty stored name writes
                            ' "".
                            If DoesFileExist(vOutputTemplatePath & sFileName, True) Then
                                FileCopyRepeatAttempts(vOutputTemplatePath & sFileName, sUnique, 5)
                                If GSesh("AbsolutePathing") Then
                                    data.Fields.Item(oCol.Name).Value = sFilePath
                                Else
                                    data.Fields.Item(oCol.Name).Value = sUnique
                                End If
                            End If
                        Else
                            data.Fields.Item(oCol.Name).Value = ""
                        End If
                    Else
                        ' Every column not matched above is copied unchanged from the source row.
                        data.Fields.Item(oCol.Name).Value = vData(lCurrColumn, lCurrRow)
                    End If
                Next

                ' ADO's Unique Table property is cleared for the Update and then restored. The
                ' recordset keeps its original setting for later rows and calls.
                sUnique = CStr(data.Properties("Unique Table").Value)
                data.Properties("Unique Table").Value = ""
                data.Update()
                data.Properties("Unique Table").Value = sUnique
                If ReturnLastAddedID Then
                    ' The ID is read back after Update, so it is the database-assigned value. When
                    ' several rows are copied, the ID of the last one is returned.
                    lNewEntityID = CInt(data.Fields.Item("ID").Value)
                End If
                'return cube dim/level for newly added dimension
                If CubeDimensionLevelsRequired Then
                    Dim vNewParentID As Integer
                    vNewParentID = CInt(data.Fields.Item("ID").Value)

                    Dim sSQL As String
                    Dim rsCubeDimLevels As ADODB.Recordset
                    ' The query finds the level rows tied to the source dimension and the old
                    ' report, ordered by level. OldParentID here is the source report ID passed in
                    ' by XCloneObject.
                    sSQL = "Select rptent.* from report_entity rptent WHERE rptent.report_entity_type_id = 15 AND rptent.dimension_id = " & lOldEntityID & " AND report_id = " & OldParentID & " ORDER BY rptent.level"
                    rsCubeDimLevels = CType(GData.GetUpdateableRecordset(sSQL, ""), ADODB.Recordset)
                    ' MoveFirst is called only when the set is non-empty, so an empty result skips
                    ' the loop without error.
                    If Not (rsCubeDimLevels.BOF And rsCubeDimLevels.EOF) Then rsCubeDimLevels.MoveFirst()
                    Do While Not rsCubeDimLevels.EOF
                        ' The levels are cloned with dimension_id set to the new dimension's ID,
                        ' and report_id set to NewParentID through the NewValue1 slot. With
                        ' ThisRecordOnly False, each call copies every row from the current
                        ' position onward.
                        CloneDataNewParent(rsCubeDimLevels, lOldEntityID, vNewParentID, "dimension_id", False, False, "", "name", NewParentID, "report_id", False, False)
                        rsCubeDimLevels.MoveNext()
                    Loop
                    rsCubeDimLevels.Close()
                End If
            Next
        End If

        CloneDataNewParent = lNewEntityID

    End Function

    ''' <summary>
    ''' Tests the types in this order and returns the same object typed as its class. Because the
    ''' return type is Object, callers reach the class members late-bound. Any other type, including
    ''' Nothing, is returned as is.
    ''' </summary>
    Public Function CastToRealType(ByRef oBrowse As IBrowsable) As Object
        If TypeOf oBrowse Is CXLentCompany Then
            CastToRealType = CastXCompany(CType(oBrowse, CXLentCompany))
        ElseIf TypeOf oBrowse Is CXLentCon Then
            CastToRealType = CastXCon(CType(oBrowse, CXLentCon))
        ElseIf TypeOf oBrowse Is CXLentContainer Then
            CastToRealType = CastXContainer(CType(oBrowse, CXLentContainer))
        ElseIf TypeOf oBrowse Is CXLentConTyp Then
            CastToRealType = CastXConTyp(CType(oBrowse, CXLentConTyp))
        ElseIf TypeOf oBrowse Is CXLentExpr Then
            CastToRealType = CastXExpr(CType(oBrowse, CXLentExpr))
        ElseIf TypeOf oBrowse Is CXLentGroup Then
            CastToRealType = CastXGroup(CType(oBrowse, CXLentGroup))
        ElseIf TypeOf oBrowse Is CXLentInstance Then
            CastToRealType = CastXInstance(CType(oBrowse, CXLentInstance))
        ElseIf TypeOf oBrowse Is CXLentReport Then
            CastToRealType = CastXReport(CType(oBrowse, CXLentReport))
        ElseIf TypeOf oBrowse Is CXLentRoot Then
            CastToRealType = CastXRoot(CType(oBrowse, CXLentRoot))
        ElseIf TypeOf oBrowse Is CXLentRptEntity Then
            CastToRealType = CastXRptEntity(CType(oBrowse, CXLentRptEntity))
        ElseIf TypeOf oBrowse Is CXLentRptEntityGrp Then
            CastToRealType = CastXRptEntityGrp(CType(oBrowse, CXLentRptEntityGrp))
        ElseIf TypeOf oBrowse Is CXLentSchema Then
            CastToRealType = CastXSchema(CType(oBrowse, CXLentSchema))
        ElseIf TypeOf oBrowse Is CXLentPickEntry Then
            CastToRealType = CastXPickEntry(CType(oBrowse, CXLentPickEntry))
        ElseIf TypeOf oBrowse Is CXLentPickList Then
            CastToRealType = CastXPickList(CType(oBrowse, CXLentPickList))
        Else
            CastToRealType = oBrowse
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Returns a Boolean boxed as Object: True when O implements IDescribeMyChildren, False
    ''' otherwise, including when O is Nothing.
    ''' </summary>
    Public Function CanCastToIDescribeMyChildren(ByRef O As IBrowsable) As Object
        Return TypeOf O Is IDescribeMyChildren
    End Function

End Module
