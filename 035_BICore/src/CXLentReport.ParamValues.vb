' Produces the values for a report's parameters as a two-dimensional array whose rows 1, 2 and 3
' hold, for each parameter, a marker tag, the value and the caption. With no parameter string, it
' builds a parameter entry form from the report's expression records, adding one row of controls
' per expression whose operator needs a comparator. It then shows the form modally and reads the
' controls back. With a parameter string, it splits the string and matches its fields to the
' records by position. Both branches also set LastParamSelections, and the Finally block closes
' the recordset and clears the connection Parent assigned while building the form.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class CXLentReport
	Implements PLLIB.IBrowsable, PLLIB.IEditable, PLLIB.IDeletable, PLLIB.IDescribable, PLLIB.IDisplay, PLLIB.ICopy, PLLIB.IParseable, PLLIB.ICustomMethods, PLLIB.ISignalUI, PLLIB.IMoveable, PLLIB.IPermissionCheck, _IExposeMandatoryFields

    ''' <summary>
    ''' Returns False when the form is cancelled, Nothing when there are no parameter rows, and
    ''' otherwise the array. ReturnDefaultsOnly and ReturnPlaceHoldersOnly both skip showing the
    ''' form, so the preset texts come back directly. ReturnValsForScheduling swaps each marker for
    ''' a name-based one and keeps values as typed.
    ''' </summary>
    Function GetParamValues(oShellInfo As Object, Optional ParamString As String = "", Optional ReturnValsForScheduling As Boolean = False, Optional ReturnDefaultsOnly As Boolean = False, Optional ReturnPlaceHoldersOnly As Boolean = False, Optional PlaceHolderFormat As String = "<ph>n</ph>", Optional OffsetPlaceHolderIndex As Integer = 0) As Object
        Dim rsParam As ADODB.Recordset
        Dim vParams As Object
        Dim oefParam As BICore.frmParam
        Dim lPIndex As Integer
        Dim sType As String
        Dim oCon As CXLentCon
        Dim oRecURL As PLLIB.IBrowsable
        Dim lParentConID As Integer
        Dim bDeDistinct As Boolean
        Dim bIsUnionReport As Boolean = Me.IsUnionReport()
        Dim bIsETLPackage As Boolean = Me.IsETLPackage()
        Dim oOper As CXLentOperator
        Dim sConnectionString As String
        Dim vAllParams As Object
        Dim vField As Object
        Dim lNextTabIndex As Integer
        Dim bHasSub As Boolean

        ' ensure that params load for union reports or etlpackages
        If (bIsUnionReport Or bIsETLPackage) And (ParamString > "") Then
            rsParam = GetReportExpressionData(GetUnionQueryChildren(Me, "entity_id"), Nothing, False)
        Else
            rsParam = GetReportExpressionData(ID, Nothing, False)
        End If

        Try
        With rsParam
            ' Both branches work only on rows with report_entity_type_id 4, and the filter stays
            ' in force for the MoveNext loop and the RecordCount test below.
            .Filter = " report_entity_type_id = " & 4
            If ParamString = "" Then
                If HasRecords(rsParam) Then
                    ' In request launch modes, a report that has parameter rows but no parameter
                    ' string raises REQUEST_EXPECTS_PARAMETERS here instead of showing the form.
                    If eLaunchMode = eRunMode.eRunReportRequestCmd Or eLaunchMode = eRunMode.eRunReportRequest Then GLOB.AXLentAdmin.Errors.Item("REQUEST_EXPECTS_PARAMETERS").RaiseMe()
                    oOper = New CXLentOperator
                    ' One operator object is refreshed once and then repositioned with SSeek for
                    ' every row, so its Name and ID follow the current record's operator_id.
                    UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oOper).Refresh()
                    oRecURL = MyConnectionType
                    oCon = MyConnection
                    ' The connection gets its connection type as Parent for the rest of the call;
                    ' the Finally block sets it back to Nothing.
                    UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oCon).Parent = oRecURL
                    lParentConID = oRecURL.ID
                    bDeDistinct = CBool(oRecURL.RawData.Fields("distinct_support").Value)

                    ' ensure null on multidbname
                    mblnDisallowLookups = False
                    If oCon.IsMultiCatPicklist Or oCon.IsMultiCatPicklist Then
                        ' For a multi-database picklist, the "<-LOOP->" token in the connection
                        ' string is replaced by the first database, so the form's lookups run
                        ' against one concrete database.
                        sConnectionString = Replace(oCon.ConnectionString, "<-LOOP->", oCon.GetFirstDatabaseInMultiPicklist)
                    Else
                        sConnectionString = oCon.ConnectionString
                    End If
                    oCon.CacheAllConnectionVariables(True)

                    oefParam = goIxsaNixFactory.GetIxsaNixParamEntry(Nothing)
                    oefParam.ConnectionString = sConnectionString
                    oefParam.ContainerSource = GetSQLCESafeValue(Me.MyContainer.RawData, "Source")
                    oefParam.UseTimeControlWithDates = oCon.UseTimeWithDates
                    oefParam.UsingPastelAutoConnectionSystem = oCon.IsPVSAutoConnect
                    ' support smart filters
                    With CType(Me.MyContainer, CXLentContainer)
                        If .UseSQLPlannerForExec Then
                            oefParam.UseSQLPlannerOnLookups = True
                            oefParam.SQLPlannerObject = .MySQLPlannerWorker
                        End If
                    End With
                    oefParam.lblRepName.Text = Me.Name
                    lNextTabIndex = oefParam.cmdSelect.Item(0).TabIndex + 1

                    ' Tab order is numbered from 0. Each parameter row takes three consecutive
                    ' stops (label, text box, button), so with two rows the stops run 0 to 5 and
                    ' OK and Cancel get 6 and 7.
                    lNextTabIndex = 0
                    ' lPIndex counts only rows whose operator needs a comparator, so it is the
                    ' control index and can lag behind the record position.
                    lPIndex = 0
                    While Not .EOF
                        ' cast back
                        UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oOper).SSeek(.Fields("operator_id").Value)
                        If CBool(UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oOper).RawData.Fields("needs_comparator").Value) Then
                            ' Index 0 of each control array is used as it comes. Each further row
                            ' loads a new element in all five arrays at the same index, keeping
                            ' them in step.
                            If lPIndex <> 0 Then
                                oefParam.lblSelect.Load(lPIndex)
                                oefParam.txtSelect.Load(lPIndex)
                                oefParam.cmdSelect.Load(lPIndex)
                                oefParam.lblType.Load(lPIndex)
                                oefParam.lblOp.Load(lPIndex)
                            End If

                            oefParam.lblSelect.Item(lPIndex).Text = .Fields("report_entity_name").Value
                            oefParam.lblSelect.Item(lPIndex).Visible = True

                            oefParam.lblSelect.Item(lPIndex).TabIndex = lNextTabIndex
                            lNextTabIndex = lNextTabIndex + 1

                            ' With placeholders, every "n" in PlaceHolderFormat becomes the offset
                            ' index: the default "<ph>n</ph>" with row 0 and offset 2 gives
                            ' "<ph>2</ph>". Otherwise the stored comparator, after system-variable
                            ' substitution, is the default text.
                            If ReturnPlaceHoldersOnly Then
                                oefParam.txtSelect.Item(lPIndex).Text = Replace(PlaceHolderFormat, "n", (lPIndex + OffsetPlaceHolderIndex))
                            Else

                                oefParam.txtSelect.Item(lPIndex).Text = SubstituteSysVars(CStr(MapNull(.Fields("Comparator").Value, "")), False, False, False, Nothing, Nothing, False)
                            End If

                            ' The tag brackets the expression ID, so ID 57 gives
                            ' "<PARAM:57></PARAM:57>"; it becomes row 1 of the result.
                            oefParam.txtSelect.Item(lPIndex).Tag = "<PARAM:" & .Fields("ID").Value & ">" & "</PARAM:" & .Fields("ID").Value & ">"

                            ' Under feature 21 the form receives per-row settings from the
                            ' disabled, level and dimension_type columns, with null read as 0. A
                            ' true disabled flag passes this control index as MandatoryParameter.
                            If FeatureSupported(21) Then
                                If CBool(MapNull(.Fields("disabled").Value, 0)) Then
                                    oefParam.MandatoryParameter = lPIndex
                                End If

                                oefParam.ParamterInputMasks = MapNull(.Fields("level").Value, 0)
                                oefParam.ParamterLookupValidationRequired = MapNull(.Fields("dimension_type").Value, 0)
                            End If

                            ' For scheduling, a name-based marker such as
                            ' "{PARAM:Region}{/PARAM:Region}" is collected for each shown row,
                            ' growing the array by one each time. The string branch below turns
                            ' the braces back into angle brackets and the name into the ID.
                            If ReturnValsForScheduling Then
                                ' build params
                                If IsArray(vAllParams) Then
                                    ReDim Preserve vAllParams(UBound(vAllParams) + 1)
                                Else
                                    ReDim vAllParams(0)
                                End If

                                vAllParams(UBound(vAllParams)) = "{PARAM:" & .Fields("Name").Value & "}" & "{/PARAM:" & .Fields("Name").Value & "}"
                            End If

                            ' The tooltip shows the input mask in square brackets, or nothing when
                            ' the column is null or empty.
                            oefParam.ToolTip1.SetToolTip(oefParam.txtSelect.Item(lPIndex), IIf(MapNull(.Fields("input_mask").Value, "") > "", "[" & .Fields("input_mask").Value & "]", ""))

                            oefParam.txtSelect.Item(lPIndex).Visible = True
                            oefParam.txtSelect.Item(lPIndex).TabIndex = lNextTabIndex
                            lNextTabIndex = lNextTabIndex + 1

                            oefParam.cmdSelect.Item(lPIndex).Visible = True
                            oefParam.cmdSelect.Item(lPIndex).TabIndex = lNextTabIndex
                            lNextTabIndex = lNextTabIndex + 1

                            ' The text is the type's TECHDESC description, while the Tag keeps the
                            ' raw ADO type code that the read-back loop uses for type conversion,
                            ' date formatting and WrapParam.
                            oefParam.lblType.Item(lPIndex).Text = GetDataTypeAttribute(CInt(.Fields("adtype").Value), "TECHDESC", "")
                            oefParam.lblType.Item(lPIndex).Tag = .Fields("adtype").Value

                            oefParam.lblOp.Item(lPIndex).Text = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oOper).Name
                            ' The read-back loop tests the operator ID in this Tag against the
                            ' comparison operators and against IDs 17 and 18.
                            oefParam.lblOp.Item(lPIndex).Tag = UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oOper).ID

                            ' support for second param
                            If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eTextFile Or .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eCSVList Then
                                bHasSub = .Fields("use_dropdown").Value = -1
                            Else
                                bHasSub = (.Fields("use_dropdown").Value = -1) And (Not mblnDisallowLookups Or IsIn(TreatAsDates(), .Fields("adtype").Value))
                            End If

                            oefParam.cmdSelect.Item(lPIndex).Enabled = bHasSub
                            oefParam.cmdSelect.Item(lPIndex).Visible = oefParam.cmdSelect.Item(lPIndex).Enabled

                            ' better balloon tips
                            oefParam.ToolTip1.SetToolTip(oefParam.cmdSelect.Item(lPIndex), IIf(IsIn(TreatAsDates(), .Fields("adtype").Value), "Use Calendar to Pick a Date ", "Retrieve a Lookup List from the Database (this can be time consuming)"))

                            oefParam.lblType.Item(lPIndex).Visible = True
                            oefParam.lblOp.Item(lPIndex).Visible = True

                            ' For a dropdown, the button's Tag gets a prefix naming the lookup
                            ' kind, followed by its source. SQL covers direct-container, plain SQL
                            ' and derived-base-table lookups; the others are SQLPAIR,
                            ' SQLMULTISELECT, SQLPAIRMULTISELECT, FILE and CSVLIST. Subquery and
                            ' parallel-query operators get no lookup Tag.
                            If .Fields("use_dropdown").Value = -1 Then
                                ' get cat sql for expression
                                If Not IsIn(New Object() {CXLentOperator.eOperators.eInSubQuery, CXLentOperator.eOperators.eNotInSubQuery, CXLentOperator.eOperators.eInParallelQuery, CXLentOperator.eOperators.eNotInParallelQuery}, UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oOper).ID) Then
                                    If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eDirectContainer Then
                                        ' get sql using direct container
                                        ' ( which based on container we can connect to our database
                                        ' and retrieve all values for the pick list
                                        sType = GetLookupSQL(CStr(GetSQLCESafeValue(rsParam, "expression_source")), bDeDistinct, False)
                                        oefParam.cmdSelect.Item(lPIndex).Tag = "<SQL>:" & sType

                                    Else
                                        If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookup Then
                                            ' lookup entered
                                            sType = CStr(MapNull(.Fields("Lookup").Value, ""))
                                            ' All the SQL-based lookups that use the Lookup column
                                            ' get system variables replaced, but only this plain
                                            ' SQL kind also gets user pass-through variables; file
                                            ' and CSV sources stay as entered.
                                            sType = SubstituteSysVars(sType, False, False, False, Nothing, Nothing, False)
                                            sType = SubstituteUserSelectPassThroughVars(sType, -1, Nothing)
                                            oefParam.cmdSelect.Item(lPIndex).Tag = "<SQL>:" & sType

                                        Else
                                            If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookupPair Then
                                                ' id=value pair
                                                sType = CStr(MapNull(.Fields("Lookup").Value, ""))
                                                sType = SubstituteSysVars(sType, False, False, False, Nothing, Nothing, False)
                                                oefParam.cmdSelect.Item(lPIndex).Tag = "<SQLPAIR>:" & sType
                                            Else
                                                If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookupMultiselect Then
                                                    ' multiselect list SQL returning one return variable
                                                    sType = CStr(MapNull(.Fields("Lookup").Value, ""))
                                                    sType = SubstituteSysVars(sType, False, False, False, Nothing, Nothing, False)
                                                    oefParam.cmdSelect.Item(lPIndex).Tag = "<SQLMULTISELECT>:" & sType
                                                Else
                                                    If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eSQLLookupPairMultiselect Then
                                                        sType = CStr(MapNull(.Fields("Lookup").Value, ""))
                                                        sType = SubstituteSysVars(sType, False, False, False, Nothing, Nothing, False)
                                                        oefParam.cmdSelect.Item(lPIndex).Tag = "<SQLPAIRMULTISELECT>:" & sType
                                                    Else
                                                        If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eDerivedBaseTable Then
                                                            ' The derived-base-table SQL is built from the
                                                            ' expression ID and the connection type's ID taken
                                                            ' earlier.
                                                            sType = GetExprLookupSQL(CStr(.Fields("expression_id").Value), lParentConID)
                                                            oefParam.cmdSelect.Item(lPIndex).Tag = "<SQL>:" & sType
                                                        Else
                                                            If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eTextFile Then
                                                                sType = CStr(MapNull(.Fields("Lookup").Value, ""))

                                                                oefParam.cmdSelect.Item(lPIndex).Tag = "<FILE>:" & sType
                                                            Else
                                                                'CSV List
                                                                If .Fields("lookup_type").Value = CXLentExpr.eLookupTypes.eCSVList Then
                                                                    sType = CStr(MapNull(.Fields("Lookup").Value, ""))

                                                                    oefParam.cmdSelect.Item(lPIndex).Tag = "<CSVLIST>:" & sType
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If

                            ' The index advances only inside the comparator test, so rows without
                            ' a comparator leave no gap in the control arrays.
                            lPIndex = lPIndex + 1
                        End If
                        .MoveNext()
                    End While
                    oefParam.cmdOk.TabIndex = lNextTabIndex
                    lNextTabIndex = lNextTabIndex + 1
                    oefParam.cmdCancel.TabIndex = lNextTabIndex
                    lNextTabIndex = lNextTabIndex + 1

                    ' The form is sized, placed and possibly shown only when at least one row was
                    ' added; with none, the result becomes Nothing.
                    If lPIndex > 0 Then
                        ' fix bug 5829
                        oefParam.SizeToFit()

                        If Form.ActiveForm Is Nothing Then
                            CentreFormOnScreen(oefParam)
                        Else
                            CentreFormOverForm(oefParam, Form.ActiveForm)
                        End If
                        ' Added for OEM Dashboard
                        If oShellInfo.HWND_Parent <> 0 And Not IsBIEngine() Then
                            ' When the shell info gives a parent window handle and this is not the
                            ' BI engine, the form becomes a child of that window and is then moved
                            ' to UI_Left and UI_Top.
                            SetParent(oefParam.Handle.ToInt32, oShellInfo.HWND_Parent)
                            oefParam.ParentHWND = oShellInfo.HWND_Parent
                            ' Note: MoveWindowAbsolute is added since SetParent is cause moving window to 0,0 
                            MoveWindowAbsolute(oefParam.Handle.ToInt32, oShellInfo.UI_Left, oShellInfo.UI_Top)
                        Else
                            ' In the BI engine the form is centred and kept topmost. When
                            ' ISEvolutionBICProduct is true, it is made topmost and released at
                            ' once, bringing it to the front without pinning it.
                            If IsBIEngine() Then
                                CentreFormOnScreen(oefParam)
                                SetTopMostWindow(oefParam.Handle.ToInt32, True)
                            ElseIf ISEvolutionBICProduct() Then
                                SetTopMostWindow(oefParam.Handle.ToInt32, True)
                                SetTopMostWindow(oefParam.Handle.ToInt32, False)
                            End If
                        End If
                        ' ShowModal blocks until the dialog closes; without it, the preset default
                        ' or placeholder texts are read back unchanged.
                        If Not ReturnDefaultsOnly And Not ReturnPlaceHoldersOnly Then oefParam.ShowModal()
                    End If
                    ' A cancel returns False rather than an array, so callers can tell it apart
                    ' from Nothing (no parameters).
                    If oefParam.Cancelled Then
                        vParams = False
                    Else
                        If lPIndex Then
                            ' Both arrays are sized to the highest loaded control index, giving
                            ' one column per shown row.
                            ReDim vParams(3, oefParam.txtSelect.UBound)
                            ReDim LastParamSelections(3, oefParam.txtSelect.UBound)
                            For lPIndex = oefParam.txtSelect.LBound To oefParam.txtSelect.UBound
                                vParams(1, lPIndex) = oefParam.txtSelect.Item(lPIndex).Tag
                                LastParamSelections(1, lPIndex) = oefParam.txtSelect.Item(lPIndex).Tag
                                ' For the plain comparison operators outside scheduling,
                                ' IsCorrectType converts the text to the column's type using the
                                ' connection's date mask and delimiter. Other operators, and
                                ' scheduling, keep the raw text.
                                If IsIn(New Object() {CXLentOperator.eOperators.eEqualTo, CXLentOperator.eOperators.eGreaterThan, CXLentOperator.eOperators.eLessThan, CXLentOperator.eOperators.eLessThanOrEqualTo, CXLentOperator.eOperators.eGreaterThanOrEqualTo, CXLentOperator.eOperators.eNotEqualTo}, CInt(oefParam.lblOp.Item(lPIndex).Tag)) And Not ReturnValsForScheduling Then
                                    vParams(2, lPIndex) = IsCorrectType(oefParam.txtSelect.Item(lPIndex).Text, CShort(oefParam.lblType.Item(lPIndex).Tag), True, oCon.DateFormatMask, oCon.DateDelimiter)
                                Else
                                    vParams(2, lPIndex) = oefParam.txtSelect.Item(lPIndex).Text
                                End If
                                ' LastParamSelections keeps the text as typed. For date types that
                                ' parse as dates, it is rewritten in a long day-month-year form,
                                ' with the time added when the connection uses time with dates.
                                LastParamSelections(2, lPIndex) = oefParam.txtSelect.Item(lPIndex).Text

                                If Not ReturnPlaceHoldersOnly Then
                                    If Not oefParam Is Nothing Then
                                        Dim paramType As ADODB.DataTypeEnum = CShort(oefParam.lblType.Item(lPIndex).Tag)
                                        If Not oCon Is Nothing Then
                                            If IsIn(TreatAsDates(), paramType) Then
                                                If oCon.UseTimeWithDates Then
                                                    If IsDate(LastParamSelections(2, lPIndex)) Then LastParamSelections(2, lPIndex) = VB6.Format(CDate(LastParamSelections(2, lPIndex)), "dd mmmm yyyy hh:mm:ss")
                                                Else
                                                    If IsDate(LastParamSelections(2, lPIndex)) Then LastParamSelections(2, lPIndex) = VB6.Format(CDate(LastParamSelections(2, lPIndex)), "dd mmmm yyyy")
                                                End If
                                            End If
                                        End If
                                    End If
                                End If

                                vParams(3, lPIndex) = oefParam.lblSelect.Item(lPIndex).Text
                                LastParamSelections(3, lPIndex) = oefParam.lblSelect.Item(lPIndex).Text

                                ' For operator IDs 17 and 18, single quotes in the value are
                                ' doubled ("it's" becomes "it''s") and the value is wrapped by
                                ' WrapParam for its type. The remembered selection is wrapped
                                ' without the quote doubling.
                                If oefParam.lblOp.Item(lPIndex).Tag = CStr(17) Or oefParam.lblOp.Item(lPIndex).Tag = CStr(18) Then
                                    vParams(2, lPIndex) = Replace(vParams(2, lPIndex), "'", "''")
                                    vParams(2, lPIndex) = WrapParam(vParams(2, lPIndex), oefParam.lblType.Item(lPIndex).Tag)

                                    LastParamSelections(2, lPIndex) = WrapParam(LastParamSelections(2, lPIndex), oefParam.lblType.Item(lPIndex).Tag)
                                End If
                                ' Scheduling replaces the ID tag with the name-based brace marker
                                ' collected in the same order, which is the form the string branch
                                ' accepts.
                                If ReturnValsForScheduling Then vParams(1, lPIndex) = vAllParams(lPIndex)
                            Next lPIndex
                        Else

                            vParams = Nothing
                            LastParamSelections = Nothing
                        End If
                    End If
                    ' The form is closed and released whether it was cancelled, shown or skipped.
                    oefParam.Close()
                    oefParam = Nothing

                Else
                    vParams = Nothing
                    LastParamSelections = Nothing
                End If
            Else
                oCon = MyConnection
                ' Fields are split on "||" when present, else on "~~". Each field is split on
                ' "|_|", else on "[_]", into marker, value and caption:
                ' "{PARAM:Region}{/PARAM:Region}|_|North|_|Region" gives those three parts. A
                ' field with fewer than three parts makes the indexing fail.
                If InStr(ParamString, "||") > 0 Then
                    vField = Split(ParamString, "||")
                Else
                    vField = Split(ParamString, "~~")
                End If
                ReDim vParams(3, UBound(vField))

                For lPIndex = LBound(vField) To UBound(vField)
                    If InStr(CStr(vField(lPIndex)), "|_|") > 0 Then
                        vAllParams = Split(vField(lPIndex), "|_|")
                    Else
                        vAllParams = Split(vField(lPIndex), "[_]")
                    End If
                    vParams(1, lPIndex) = vAllParams(LBound(vAllParams))
                    ' Braces become angle brackets, turning the marker into
                    ' "<PARAM:Region></PARAM:Region>" ready for the name-to-ID replacement below.
                    vParams(1, lPIndex) = Replace(vParams(1, lPIndex), "{", "<")
                    vParams(1, lPIndex) = Replace(vParams(1, lPIndex), "}", ">")

                    vParams(2, lPIndex) = vAllParams(LBound(vAllParams) + 1)
                    vParams(3, lPIndex) = vAllParams(LBound(vAllParams) + 2)
                Next lPIndex

                ' Records are matched to fields by position in recordset order. More records than
                ' fields raises INVALID_PARAM_COUNT, while spare fields keep their names
                ' unreplaced.
                lPIndex = LBound(vParams, 2)

                If rsParam.RecordCount > 0 Then

                    rsParam.MoveFirst()

                    While Not rsParam.EOF
                        If lPIndex > UBound(vParams, 2) Then GLOB.AXLentAdmin.Errors.Item("INVALID_PARAM_COUNT").RaiseMe()
                        ' Every occurrence of the record's Name in the marker becomes its ID, so
                        ' Region with ID 57 gives "<PARAM:57></PARAM:57>".
                        vParams(1, lPIndex) = Replace(vParams(1, lPIndex), rsParam.Fields("Name").Value, rsParam.Fields("ID").Value)
                        ' Values for the plain comparison operators are type-converted as in the
                        ' form branch, except in union reports and ETL packages, where they stay
                        ' as given.
                        If IsIn(New Object() {CXLentOperator.eOperators.eEqualTo, CXLentOperator.eOperators.eGreaterThan, CXLentOperator.eOperators.eLessThan, CXLentOperator.eOperators.eLessThanOrEqualTo, CXLentOperator.eOperators.eGreaterThanOrEqualTo, CXLentOperator.eOperators.eNotEqualTo}, rsParam.Fields("operator_id").Value) And Not bIsUnionReport And Not bIsETLPackage Then
                            vParams(2, lPIndex) = IsCorrectType(vParams(2, lPIndex), CInt(rsParam.Fields("adtype").Value), True, oCon.DateFormatMask, oCon.DateDelimiter)
                        End If
                        rsParam.MoveNext()
                        lPIndex = lPIndex + 1
                    End While

                End If

                ' Here the remembered selection is the same array that is returned, without the
                ' date reformatting applied to form input.
                LastParamSelections = vParams
            End If

            GetParamValues = vParams
            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
        End With
        Finally
        ' Runs even when an error is raised above. It checks the state again so an already closed
        ' recordset is not closed twice, and clears the connection's Parent on every exit.
        If Not rsParam Is Nothing AndAlso rsParam.State = ADODB.ObjectStateEnum.adStateOpen Then rsParam.Close()
        rsParam = Nothing
        If Not oCon Is Nothing Then UpgradeSupport.PLLIBICast_definst.CastXBrowsable(oCon).Parent = Nothing
        oRecURL = Nothing
        oCon = Nothing
        End Try
    End Function
End Class
