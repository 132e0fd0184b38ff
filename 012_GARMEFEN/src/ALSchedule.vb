''' <summary>
''' Represents one report schedule stored as a row of the "simple_schedule" table, with each
''' property bound to a column by SetFieldPropertyMappings. RequiresRun reads RunOnDays, RunAtHours
''' and LastRequested to decide whether an hour slot for today has passed since the last request.
''' SendInstanceForRun submits the report through CReportManager, then stamps LastRequested and
''' LastRequestId and saves the row. Because of that save, the next RequiresRun call will not fire
''' again for the same slot.
''' </summary>
Public Class ALSchedule
	Inherits FENVELIN.CDataEntity
#Region "Accessor methods"
	Private mstrName As String = ""

	Public Property Name() As String
		Get
			Return mstrName
		End Get
		Set(ByVal value As String)
			mstrName = value
		End Set
	End Property

	Private mlngReportId As Long


	Public Property ReportId() As Long
		Get
			Return mlngReportId
		End Get
		Set(ByVal value As Long)
			mlngReportId = value
		End Set
	End Property

	Private mstrParameterString As String


	Public Property ParameterString() As String
		Get
			Return mstrParameterString
		End Get
		Set(ByVal value As String)
			mstrParameterString = value
		End Set
	End Property

	''' <summary>
	''' Comma-separated hours of the day, such as "6,14". RequiresRun converts each entry with CInt
	''' into an hour for today, so every entry must be a whole number from 0 to 23 or the call
	''' throws.
	''' </summary>
	Private mstrRunAtHours As String


	Public Property RunAtHours() As String
		Get
			Return mstrRunAtHours
		End Get
		Set(ByVal value As String)
			mstrRunAtHours = value
		End Set
	End Property

	''' <summary>
	''' Comma-separated day codes that are matched against the first three letters of today's day
	''' name in upper case, such as "MON,FRI". An empty value lets the schedule run on any day.
	''' </summary>
	Private mstrRunOnDays As String


	Public Property RunOnDays() As String
		Get
			Return mstrRunOnDays
		End Get
		Set(ByVal value As String)
			mstrRunOnDays = value
		End Set
	End Property

	Private mdtLastRequested As Date


	Public Property LastRequested() As Date
		Get
			Return mdtLastRequested
		End Get
		Set(ByVal value As Date)
			mdtLastRequested = value
		End Set
	End Property

	Private mlngLastRequestId As Long


	Public Property LastRequestId() As Long
		Get
			Return mlngLastRequestId
		End Get
		Set(ByVal value As Long)
			mlngLastRequestId = value
		End Set
	End Property

	Private mlngDisabled As Long


	Public Property Disabled() As Long
		Get
			Return mlngDisabled
		End Get
		Set(ByVal value As Long)
			mlngDisabled = value
		End Set
	End Property

	Private mlngDisablementType As Long


	Public Property DisablementType() As Long
		Get
			Return mlngDisablementType
		End Get
		Set(ByVal value As Long)
			mlngDisablementType = value
		End Set
	End Property
	''' <summary>
	''' Values start at 1 (eHTM is 2, eMHT is 3, and so on), so a stored 0 means no format was
	''' chosen.
	''' </summary>
	Public Enum eSupportedOutputFormats
		eXLS = 1
		eHTM
		eMHT
		eSLK
		eXML
		eCSV
		eCAB
		ePDF
		eXLSX
		eXLSM
		eXLSB
		eGZIP
		eXLSOnlyCAB
	End Enum
	Private mlngOutputFileFormatId As eSupportedOutputFormats


	Public Property OutputFileFormatId() As eSupportedOutputFormats
		Get
			Return mlngOutputFileFormatId
		End Get
		Set(ByVal value As eSupportedOutputFormats)
			mlngOutputFileFormatId = value
		End Set
	End Property


#End Region



#Region "Public methods"

	Public Overrides Sub AddChild(ByVal obj As Object)

	End Sub

	Public Overrides Function GetNewInstance() As Object
		' The new instance uses the same connection string as this one.
		Return New ALSchedule(ConnectionString)
	End Function

	Protected Overrides Sub SetChildObjectExposers()

	End Sub

	Protected Overrides Sub SetFieldPropertyMappings()
		MyBase.AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.sqlString)
		MyBase.AddFieldPropertyMap("report_id", "ReportId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
		MyBase.AddFieldPropertyMap("sched_parameters", "ParameterString", FENVELIN.CData.SQLFormatEnum.sqlString)
		MyBase.AddFieldPropertyMap("sched_hours", "RunAtHours", FENVELIN.CData.SQLFormatEnum.sqlString)
		MyBase.AddFieldPropertyMap("sched_days", "RunOnDays", FENVELIN.CData.SQLFormatEnum.sqlString)
		MyBase.AddFieldPropertyMap("last_requested_run", "LastRequested", FENVELIN.CData.SQLFormatEnum.sqlDate)
		MyBase.AddFieldPropertyMap("last_request_id", "LastRequestId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
		MyBase.AddFieldPropertyMap("disabled", "Disabled", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
		MyBase.AddFieldPropertyMap("diable_type", "DisablementType", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
		MyBase.AddFieldPropertyMap("output_format", "OutputFileFormatId", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
	End Sub

	Protected Overrides Sub SetForeignObjectExposers()

	End Sub

	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object

	End Function
#End Region

#Region "Constructors"
	Sub New(ByVal ConnectionString As String)
		' Binds the entity to the "simple_schedule" table, with key column "id" exposed as
		' property "ID".
		MyBase.New("simple_schedule", "id", "ID", ConnectionString, True)
	End Sub
#End Region



	Public Sub SendInstanceForRun()
		Dim objRptMgr As New CReportManager(ConnectionString)
		Dim lngRequestId As Long
		Dim lngOutputFormat As eSupportedOutputFormats = eSupportedOutputFormats.eXLS
		Try
			Try
				' A zero format falls back to eXLS before the request is sent.
				If Me.OutputFileFormatId = 0 Then
					lngOutputFormat = eSupportedOutputFormats.eXLS
				Else
					lngOutputFormat = Me.OutputFileFormatId
				End If
			Catch ex As Exception

			End Try
			' The report id and format are narrowed with CInt, so an id outside the Integer range
			' throws OverflowException. A null parameter string is sent as "". The returned
			' request id is kept for LastRequestId.
			lngRequestId = objRptMgr.Reports_RunReport(CInt(Me.ReportId), "", "", CInt(lngOutputFormat), CStr(IIf(String.IsNullOrEmpty(Me.ParameterString), "", Me.ParameterString)), "", "")
			' Stamping the request time and then saving is what stops RequiresRun from selecting
			' this hour slot again.
			Me.LastRequested = Now
			Me.LastRequestId = lngRequestId
			Me.Save()

		Catch ex As Exception
			Throw ex
		Finally
			objRptMgr = Nothing
		End Try

	End Sub

	Public Function RequiresRun() As Boolean
		Dim blnRun As Boolean
		Dim dtmToRun As Date
		Dim strArDaysOfWeek As String() = Split(Me.RunOnDays, ",")
		Dim strArHoursOfDay As String() = Split(Me.RunAtHours, ",")
		' Today's day name is cut to its first three letters; on a Wednesday, for example,
		' "WEDNESDAY" becomes "WED".
		If modCommonExtensions.IsIn(strArDaysOfWeek, Now.DayOfWeek.ToString.ToUpper.Substring(0, 3)) Or String.IsNullOrEmpty(Me.RunOnDays) Then
			For i As Long = strArHoursOfDay.GetLowerBound(0) To strArHoursOfDay.GetUpperBound(0)
				' Builds today's date at the listed hour with zero minutes and seconds.
				dtmToRun = New DateTime(Now.Year, Now.Month, Now.Day, CInt(strArHoursOfDay(CInt(i))), 0, 0)
				' A slot qualifies only if it lies after the last request and before now. For
				' example, with hours "6,14", a last request today at 06:05 and the time now
				' 14:30, 06:00 fails the first test and 14:00 passes both, so the result is True.
				' Only today's slots are checked, so a slot missed on an earlier day is never
				' picked up.
				If dtmToRun > Me.LastRequested And dtmToRun < Now Then
					blnRun = True
					Exit For
				End If
			Next
		End If

		Return blnRun
	End Function

End Class
