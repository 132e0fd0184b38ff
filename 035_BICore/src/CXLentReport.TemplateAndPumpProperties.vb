' Exposes a report's settings as read-only properties, taken from the current RawData row and the
' session values in GSesh, and moves through the browse recordset rstData. Most properties first
' check FeatureSupported with a numbered flag, or the report type (data pump, ETL script, DB
' cloner, cube definition), and fall back to a default when the check fails. Several properties
' build on each other. DataPumpConnection and DataCloneSourceConnection turn the ids from
' DataPumpTargetConnId and DataCloneSourceConnId into refreshed CXLentCon objects, and
' TranslateETLAccessToSQL reads the type of the target connection.
#Region "Imports"

Imports System.Data.Sql
Imports System.Data.SqlClient
Imports PLLIB


#End Region 'Imports

Partial Class CXLentReport
	Implements IBrowsable, _
				IEditable, _
				IDeletable, _
				IDescribable, _
				IDisplay, _
				ICopy, _
				IParseable, _
				ICustomMethods, _
				ISignalUI, _
				IMoveable, _
				IPermissionCheck, _IExposeMandatoryFields

#Region "Data"

#End Region 'Data

#Region "Interface Definitions"

#Region "Properties"

	''' <summary>
	''' Picks the folder in this order: the blueprint DynamicTemplePath field, then
	''' DefaultTemplatePath when AbsolutePathing is set. Otherwise, an output_template with no
	''' backslash, or a null one, also gets DefaultTemplatePath, because a null maps to "" and
	''' contains no backslash. For example, with AbsolutePathing 0 and output_template "C:\T\a.xlt",
	''' the fourth branch applies and the result is StripPathFromFile of that value.
	''' </summary>
	Public ReadOnly Property TemplateFolder() As String

		Get

			If IsUsingBluePrintTemplate() Then
				TemplateFolder = DerivedField("DynamicTemplePath")
			ElseIf GSesh.Item("AbsolutePathing") Then
				TemplateFolder = GSesh.Item("DefaultTemplatePath")
			ElseIf GSesh.Item("AbsolutePathing") = 0 And (InStr(MapNull(RawData.Fields("output_template").Value, ""), "\") = 0) Then
				TemplateFolder = GSesh.Item("DefaultTemplatePath")
			ElseIf GSesh.Item("AbsolutePathing") = 0 And MapNull(RawData.Fields("output_template").Value, "") > "" Then
				TemplateFolder = StripPathFromFile(Trim(MapNull(RawData.Fields("output_template").Value, "")))
			Else
				TemplateFolder = GSesh.Item("DefaultTemplatePath")
			End If

			' An empty folder is returned as it is; only a non-empty one is passed to WrapPath.
			If TemplateFolder > "" Then
				TemplateFolder = WrapPath(TemplateFolder)
			End If

		End Get

	End Property

	Public ReadOnly Property DefaultCubeFilePath As String

		Get
			Return GSesh.Item("DefaultCubeFilePath")
		End Get

	End Property


	''' <summary>
	''' Without AbsolutePathing, returns the trimmed output_template unchanged. With it, keeps only
	''' the StripFileFromPath part of the stored value, placed after DefaultTemplatePath, so the
	''' stored folder is ignored.
	''' </summary>
	Public ReadOnly Property BluePrintTemplateFile As String
		Get

			BluePrintTemplateFile = Trim(MapNull(RawData.Fields("output_template").Value, ""))

			If GSesh.Item("AbsolutePathing") And BluePrintTemplateFile > "" Then
				BluePrintTemplateFile = GSesh.Item("DefaultTemplatePath") & StripFileFromPath(BluePrintTemplateFile)
			End If

		End Get
	End Property

	Public WriteOnly Property OverRidePastelOnlyFlag() As Boolean

		Set(value As Boolean)

			mblnOverRidePastelOnlyFlag = value

		End Set

	End Property

	Public Property ETLObjectsOnly() As Boolean
		Get
			Return mblnETLObjectsOnly
		End Get
		Set(value As Boolean)

			mblnETLObjectsOnly = value


		End Set
	End Property

	''' <summary>
	''' Shares feature flag 26 with ApplyFieldAliasing and DataPumpTrimStringsOnLoad. When the flag
	''' is off, nothing is assigned and the property returns Nothing.
	''' </summary>
	Public ReadOnly Property ClearAdditionalRangesOnLinkTemplate() As String

		Get

            If FeatureSupported(26) Then
                ClearAdditionalRangesOnLinkTemplate = MapNull(RawData.Fields("udf_chr_2").Value, "")
            End If


        End Get

	End Property

	''' <summary>
	''' Combines the caller's limit with the stored top_rows, where -1 means unlimited on both
	''' sides. If one side is -1, the other side's value is returned; if both are set, the smaller
	''' wins. For example, LimitRows 500 with top_rows 100 returns 100, and LimitRows -1 with a null
	''' top_rows returns -1.
	''' </summary>
	Public ReadOnly Property Toprows(Optional LimitRows As Integer = -1) As Integer

		Get

			Dim LocToRows As Integer

            If FeatureSupported(21) Then
                LocToRows = MapNull(RawData.Fields("top_rows").Value, -1)
            Else
                LocToRows = -1 'not supported
            End If

            '
            'Here is a specail section that forces bi-pro to use the integer limit if big-pro top_rows is not being used
            'Otherwise the smaller of the too will be used
            '
            If LimitRows = -1 And LocToRows = -1 Then
                ' This assigns rather than returns, so control leaves the If and the -1 is
                ' returned at the end of the Get.
                Toprows = -1 'no limitation on size of report
            ElseIf LimitRows = -1 And LocToRows <> -1 Then
                Return LocToRows
            ElseIf LimitRows <> -1 And LocToRows = -1 Then
                Return LimitRows
            ElseIf LimitRows <> -1 And LocToRows <> -1 Then
                If LimitRows <= LocToRows Then
                    Return LimitRows
                ElseIf LimitRows > LocToRows Then
                    Return LocToRows
                End If
            Else
                Return -1 'no limitations on size of report
            End If

		End Get

	End Property

	Public ReadOnly Property ReportUserLevel() As Integer

		Get

			' A null access_level, or a missing feature 23, both give -1.
			If FeatureSupported(23) Then
				Return MapNull(RawData.Fields("access_level").Value, -1)
			Else
				Return -1 'notsupported
			End If

		End Get

	End Property

	Public ReadOnly Property HasAggregateDisplays() As Boolean
		Get
			
			Dim lintAggregateDisplays As Integer

            ' Counts the report_entity rows for this report whose aggregator is above zero; one or
            ' more such rows gives True.
            lintAggregateDisplays = GData.GetDataValue("SELECT COUNT(*) FROM report_entity WHERE report_id = " & ID & " AND aggregator > " & 0)

            If lintAggregateDisplays > 0 Then
                Return True
			Else
				Return False
			End If


		End Get
	End Property

	Public ReadOnly Property ApplyFieldAliasing() As Boolean
		Get

			' BI core always returns False here, whatever udf_int_1 holds; elsewhere a null
			' udf_int_1 maps to 0 and so to False.
			If IsBICore() Then
				Return False
			Else
				If FeatureSupported(26) Then
                    ApplyFieldAliasing = MapNull(RawData.Fields("udf_int_1").Value, 0)
                Else
                    Return False
                End If

			End If

		End Get
	End Property

	Public ReadOnly Property DataPumpTrimStringsOnLoad() As Boolean
		Get

            If FeatureSupported(26) Then
                DataPumpTrimStringsOnLoad = MapNull(RawData.Fields("udf_int_3").Value, 0)
            Else
                Return False
            End If

        End Get
	End Property

	Public ReadOnly Property DynamicTemplePath As String
		Get

			' Solution ids 10, 18, 13, 19, 17 and 4, and the two V11 product checks, use the
			' wrapped PastelCompanyPath. Every other case uses the @DYN_TEMPLATE_FOLDER@ session
			' value.
			If IsIn(New Object() {10, 18, 13, 19, 17, 4}, GSesh.Item("SolutionID")) Or _
				IsPastelV11BIProduct() Or IsPastelXpressV11BIProduct() Then
				Return WrapPath(GSesh.Item("PastelCompanyPath"))
			Else
				Return WrapPath(GSesh.Item("@DYN_TEMPLATE_FOLDER@"))
			End If

		End Get
	End Property

	Public ReadOnly Property HelpDocument() As String
		Get

            HelpDocument = MapNull(RawData.Fields("udf_chr_1").Value, "")

            ' The help document text is run through SubstituteSysVars after null mapping, so any
            ' system variables it contains are expanded.
            HelpDocument = SubstituteSysVars(HelpDocument, False, False, False, Nothing, Nothing, False)

        End Get
	End Property

	Public ReadOnly Property DataPumpTargetConnId As Integer
		Get

			Dim lstrDataPumpConnection As String
			Dim lintDataPumpConnection As Integer

			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then

                ' pump_targ_conn_name is read as text and used only when IsNumeric accepts it. Any
                ' other value, and any report that is not a pump, ETL script or cloner, gives id
                ' 0.
                lstrDataPumpConnection = MapNull(RawData.Fields("pump_targ_conn_name").Value, 0)

                If IsNumeric(lstrDataPumpConnection) Then
					lintDataPumpConnection = lstrDataPumpConnection
				Else
					lintDataPumpConnection = 0
				End If

			End If

			Return lintDataPumpConnection

		End Get
	End Property

	Public ReadOnly Property DataPumpConnection As CXLentCon
		Get

			Dim lintDataPumpConnection As Integer
			Dim ostrMessageNumber As String
			Dim olngMessageNumber As Integer
			
			' Only an id above 0 yields a connection. The object gets ThisConnection set and is
			' refreshed through its IBrowsable interface before it is returned. Every other path
			' calls RaiseMe on ETL_TARGET_CONNECTION_NOT_SPECIFIED with the report Name.
			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then


				lintDataPumpConnection = DataPumpTargetConnId

				If lintDataPumpConnection > 0 Then
					Dim lobjCon As New CXLentCon
					Dim lclsAs As IBrowsable = lobjCon
					lobjCon.ThisConnection = lintDataPumpConnection
					lclsAs.Refresh()
					Return lobjCon
				Else
					GLOB.AXLentAdmin.Errors("ETL_TARGET_CONNECTION_NOT_SPECIFIED").RaiseMe(New Object() {Name})
				End If

			Else
				GLOB.AXLentAdmin.Errors("ETL_TARGET_CONNECTION_NOT_SPECIFIED").RaiseMe(New Object() {Name})
			End If

		End Get
	End Property

	Public ReadOnly Property DataPumpConnectionName As String
		Get

			Dim lstrCommandString As String
			Dim lintConnectionNameList As String

			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then

				' The id is taken from DataPumpTargetConnId and quoted as text. An id of 0, or one
				' with no connection_info row, maps to "".
				lstrCommandString = "SELECT name FROM [connection_info] WHERE id = '" & DataPumpTargetConnId & "'"
                lintConnectionNameList = MapNull(GData.GetDataValue(lstrCommandString), "")
				DataPumpConnectionName = lintConnectionNameList
			End If

		End Get
	End Property

	Public ReadOnly Property DataPumpTargetSQL As String
		Get

			' Unlike the neighbouring pump properties, this one excludes ETL scripts: only data
			' pumps and cloners return pump_targ_sql. Other types get Nothing.
			If IsDataPump() Or IsDBCloner() Then
                DataPumpTargetSQL = MapNull(RawData.Fields("pump_targ_sql").Value, "")
            End If

        End Get
	End Property

	Public ReadOnly Property DataPumpDDL As String
		Get

			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then
                DataPumpDDL = MapNull(RawData.Fields("pump_targ_ddl_create").Value, "")
            End If

        End Get
	End Property

	Public ReadOnly Property DataPumpPreDDLCheck As String
		Get

			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then
                DataPumpPreDDLCheck = MapNull(RawData.Fields("pump_targ_object_check_exist").Value, "")
            End If

        End Get
	End Property

	Public ReadOnly Property DataPumpPostLoadScript As String
		Get

			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then
                DataPumpPostLoadScript = MapNull(RawData.Fields("pump_post_scripts").Value, "")
            End If

        End Get
	End Property

	Public ReadOnly Property DataPumpTruncateFirst() As Boolean
		Get

            ' For report types other than a data pump, nothing is assigned and the property
            ' returns False. A null column also gives False.
            If IsDataPump() Then
                DataPumpTruncateFirst = MapNull(RawData.Fields("pump_targ_truncate_first").Value, False)
            End If

        End Get
	End Property

	Public ReadOnly Property DataPumpRecordLoadAction() As CXLentReport.eDataPumpAction
		Get

			If IsDataPump() Then
                ' A null pump_target_action defaults to eAppend.
                DataPumpRecordLoadAction = MapNull(RawData.Fields("pump_target_action").Value, eDataPumpAction.eAppend)
            End If

        End Get
	End Property

	Public ReadOnly Property DataPumpTargetUniqueKey As Object
		Get

            Dim lstrDataPumpKeys As String
            Dim lnewKeys As Object
            Dim lintIDX As Integer

            ' Splits pump_key_fields on commas and trims each part, so "Id, Code " becomes
            ' {"Id","Code"}. An empty value, or a report that is not a data pump, returns Nothing.
            If IsDataPump() Then
                lstrDataPumpKeys = MapNull(RawData.Fields("pump_key_fields").Value, "")

                If lstrDataPumpKeys > "" Then

                    lnewKeys = Split(lstrDataPumpKeys, ",")

                    For lintIDX = LBound(lnewKeys) To UBound(lnewKeys)
                        lnewKeys(lintIDX) = Trim(lnewKeys(lintIDX))
                    Next

                    DataPumpTargetUniqueKey = lnewKeys
                Else
                    DataPumpTargetUniqueKey = Nothing
                End If
            End If

        End Get
	End Property

	Public ReadOnly Property DataCloneSourceConnId As Integer
		Get

			Dim lstrDataPumpConnection As String
			Dim lintDataPumpConnection As Integer

			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then

                ' The source id is parsed the same way as the target id: numeric text becomes the
                ' id, anything else becomes 0, here read from pump_key_fields.
                lstrDataPumpConnection = MapNull(RawData.Fields("pump_key_fields").Value, 0)

                If IsNumeric(lstrDataPumpConnection) Then
					lintDataPumpConnection = lstrDataPumpConnection
				Else
					lintDataPumpConnection = 0
				End If

			End If

			Return lintDataPumpConnection

		End Get
	End Property

	Public ReadOnly Property DataCloneSourceConnection As CXLentCon
		Get

			Dim lintDataPumpConnection As Integer
			Dim ostrMessageNumber As String
			Dim olngMessageNumber As Integer

			' Only DB cloners resolve a source connection, and only when its id is above 0. Other
			' cases call RaiseMe with the same error key that the target connection uses.
			If IsDBCloner() Then

				lintDataPumpConnection = DataCloneSourceConnId

				If lintDataPumpConnection > 0 Then
					Dim lobjCon As New CXLentCon
					Dim lclsAs As IBrowsable = lobjCon
					lobjCon.ThisConnection = lintDataPumpConnection
					lclsAs.Refresh()
					Return lobjCon
				Else
					GLOB.AXLentAdmin.Errors("ETL_TARGET_CONNECTION_NOT_SPECIFIED").RaiseMe(New Object() {Name})
				End If

			Else
				GLOB.AXLentAdmin.Errors("ETL_TARGET_CONNECTION_NOT_SPECIFIED").RaiseMe(New Object() {Name})
			End If

		End Get
	End Property

	Public ReadOnly Property DataClonerSourceConnectionName As String
		Get

			Dim lstrCommandString As String
			Dim lintConnectionNameList As String

			If IsDataPump() Or IsETLScript() Or IsDBCloner() Then

				' Looks up the source connection's name in connection_info by
				' DataCloneSourceConnId, mapping a missing row to "".
				lstrCommandString = "SELECT name FROM [connection_info] WHERE id = '" & DataCloneSourceConnId & "'"
                lintConnectionNameList = MapNull(GData.GetDataValue(lstrCommandString), "")
				DataClonerSourceConnectionName = lintConnectionNameList
			End If

		End Get
	End Property

	Public Property FunctionalGUID As String
		Get
            ' When feature 30 is missing, the getter returns Nothing.
            If FeatureSupported(30) Then
                FunctionalGUID = MapNull(RawData.Fields("functional_guid").Value, "")
            End If
		End Get
		Set(value As String)

			''Actually we dont want to change the functional GUID
			''If the report serves as a template, we move the GUID
			''to the copied instance and cause the template/copie to be regenerated as new versions of the same functional item of metadata
			ChangeReportFunctionalGUID(ID, value)

		End Set

	End Property

	Public Property ShowProgressScreenWhenWorking() As Boolean

        Get

            Return mblnShowProgressScreenWhenWorking

        End Get

        Set(value As Boolean)

            mblnShowProgressScreenWhenWorking = value

        End Set

    End Property

	Public ReadOnly Property ReportOwnedByCompany As Boolean
		Get
			' Union reports defer to their children's container ownership, while standard and
			' subquery reports ask whether their container is the creator. Any other report type
			' returns False.
			If IsUnionReport() Then
				Return UnionChildrenContainerOwned()
			ElseIf IsStandardReport() Or IsSubQueryReport() Then
					Return XCast.CastXContainer(MyContainer).IsContainerCreator = True

			End If
		End Get
	End Property

	Friend WriteOnly Property ByPassDeleteTemplateOnDeletPrompt() As Boolean

		Set(value As Boolean)

			mblnByPassDeleteTemplateOnDeletPrompt = value

		End Set

	End Property

	Friend ReadOnly Property TranslateETLAccessToSQL() As Boolean
		Get

			If mblnTranslateETLToSQL Then
				' Reading DataPumpConnection here can reach RaiseMe when no target id is set. It
				' is reached only when mblnTranslateETLToSQL is True.
				If XCast.CastXConTyp(DataPumpConnection.MyConnectionType).IsSQLServerConnTyp Then
					Return True
				Else
					Return False
				End If
			Else
				Return False
			End If
		End Get
	End Property

#Region "Private Properties"

	Private ReadOnly Property CubeFile() As String
		Get

			Dim lstrCubeFile As String
			Dim lstrCubeFilePath As String

            ' When the part left after StripPathFromFile, with its backslashes removed, is blank,
            ' the wrapped DefaultCubeFilePath is placed in front of the stored name. Otherwise the
            ' stored value is returned unchanged.
            lstrCubeFile = Trim(MapNull(RawData.Fields("cube_file").Value, ""))
			'
			' Validate
			If Trim(Replace(StripPathFromFile(lstrCubeFile), "\", "")) <= "" Then
				lstrCubeFilePath = WrapPath(GSesh.Item("DefaultCubeFilePath"))
				lstrCubeFile = lstrCubeFilePath & lstrCubeFile
			Else
				lstrCubeFilePath = WrapPath(StripPathFromFile(lstrCubeFile))
				lstrCubeFile = lstrCubeFile
			End If

			CubeFile = lstrCubeFile

		End Get
	End Property

#End Region 'Private Properties

	Public ReadOnly Property OutputGenerateFile() As String
		Get

			If FeatureSupported(1) Then
				' This value is read through GetSQLCESafeValue, not straight from RawData.Fields
				' like the other columns.
				OutputGenerateFile = MapNull(GetSQLCESafeValue(RawData, "output_to"), "")
			Else
				Return "" 'Not Supported
			End If

		End Get
	End Property


	Public ReadOnly Property DimensionCount() As Integer
		Get

			' Only cube definitions are counted; every other report type returns 0.
			If IsCubeDefinition() Then
				Return GetCubeDefDimensionCount(ID)
			End If

		End Get
	End Property

	Public ReadOnly Property RequiresExcelGenerator() As Boolean
	  Get

		If FeatureSupported(44) Then
		  ' A null extra_int_1 maps to False, as does a missing feature 44.
		  Return MapNull(RawData.Fields("extra_int_1").Value, False)
		Else
		  Return False
		End If

	  End Get
	End Property

	Public ReadOnly Property IsReportLocked() As Boolean

	  Get

        Return MapNull(RawData.Fields("locked").Value, False)

    End Get

	End Property


	Private ReadOnly Property SupportsShowHideReportsInConsolMode() As Boolean

		Get

			' Starts at False and becomes True only when all four checks pass: not Simply
			' Accounting, feature 47, BI core, and the integrator's consolidated-mode support.
			SupportsShowHideReportsInConsolMode = False

            If Not IsSimplyAccounting() Then
                If FeatureSupported(47) Then
                    If IsBICore() Then
                        If GIntegrator.FeatureSupport.ShowHideReportsWhenInConsolidatedMode Then

                            SupportsShowHideReportsInConsolMode = True

                        End If
                    End If
                End If
            End If
        End Get

	End Property

#End Region 'Properties

#End Region 'Interface Definitions

#Region "IBrowsable Methods"

	''' <summary>
	''' The move methods act directly on rstData, so they change the position that later reads of
	''' the browse recordset see.
	''' </summary>
	Public Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
		'Move to the first position in the browsing
		'recordset.
        rstData.MoveFirst()

	End Sub

	Public Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
		'Move to the last position in the
		'recordset.
        rstData.MoveLast()

	End Sub

	Public Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
		'Move the recordset Next
        rstData.MoveNext()

	End Sub

	Public Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
	End Sub

#End Region 'IBrowsable Methods

End Class
