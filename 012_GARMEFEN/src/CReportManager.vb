' Wraps report groups, reports and report entities behind one facade of flat methods, so a caller
' can walk each list with Refresh, EOF, ID, Name and MoveNext calls without touching the
' underlying objects. The constructor builds the group list and takes the report list from its
' children; SetUser then gives both the same login ID. The entity list stays empty until
' RptEntity_GetByReport fills it. Most methods log failures and rethrow them, and the per-report
' lookups each load a fresh report object instead of using the shared cursors.
Imports ELTAVEX
Imports FENVELIN

Public Class CReportManager
    Inherits IPassesInConnectionString
    ''' <summary>
    ''' The report and entity fields below are cursors that persist between calls, so each keeps its
    ''' position across the paired EOF/ID/Name/MoveNext calls.
    ''' </summary>
    Private objGroups As CGroup 'object containing all report groups
    Private objReports As IBrowsable 'object containing this group's reports
    Private objRptEntity As IBrowsable 'object containing this report's entities
    Private mstrConnectionString As String = ""

    ''' <summary>
    ''' Returns CheckUserExists' result and passes its message back through strMsg. The groups and
    ''' reports get the same login ID, and on failure both are reset to 0, so a failed login also
    ''' clears a login set by an earlier call.
    ''' </summary>
    Public Function SetUser(ByVal strUsername As String, ByVal strPassword As String, ByRef strMsg As String) As Boolean
        Try
            With New CSecurity(Me.ConnectionString)
                SetUser = .CheckUserExists(strUsername, strPassword, strMsg)

                If SetUser Then
                    'valid user
                    Me.objGroups.LoginID = CType(.LoginId, Long)
                    Me.objReports.CastMe.LoginID = .LoginId
                Else
                    'bad username or password
                    Me.objGroups.LoginID = 0
                    Me.objReports.CastMe.LoginID = 0
                End If
            End With
        Catch ex As Exception
            LogEvent("SetUser - " + ex.Message, "Error")
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Passes the connection string to the base class before InitObjects runs, because InitObjects
    ''' reads Me.ConnectionString.
    ''' </summary>
    Public Sub New(ByVal ConnectionString As String)
        MyBase.New(ConnectionString)
        Me.InitObjects()
    End Sub

    ''' <summary>
    ''' Runs the base parameterless constructor, so InitObjects works with whatever connection
    ''' string the base class holds by default.
    ''' </summary>
    Public Sub New()
        Me.InitObjects()
    End Sub

    Private Sub InitObjects()
        ' GConfig is a module-level global, so only the first instance to find it Nothing builds
        ' it, and later instances share it whatever their connection string.
        If IsNothing(modAdmin.GConfig) Then modAdmin.GConfig = New CConfiguration(Me.ConnectionString)

        objGroups = New CGroup(Me.ConnectionString)
        ' Reports is the group object's child list rather than an independent object, which ties
        ' report browsing to the group cursor.
        Me.objReports = objGroups.CastBrowsable.Children

        Try
            If modAdmin.GConfig.SecureMode Then
                objGroups.UseSecurity = True
                objReports.CastMe.UseSecurity = True
            End If
        Catch ex As Exception
            ' Any error while reading SecureMode or setting the flags is replaced by a new
            ' exception whose message carries the original text.
            Throw New Exception("Error setting security on ; " & ex.Message)
        End Try

    End Sub

    Public Sub Groups_Refresh()
        Try
            objGroups.CastBrowsable.Refresh()
        Catch ex As Exception
            LogEvent("Groups_Refresh - " + ex.Message, "Error")
            Throw ex
        End Try
    End Sub

    Public Function Groups_EOF() As Boolean
        Try
            Return (objGroups.CastBrowsable.EOF)
        Catch ex As Exception
            LogEvent("Groups_EOF - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function Groups_ID() As Integer
        Try
            Return (objGroups.CastBrowsable.ID)
        Catch ex As Exception
            LogEvent("Groups_ID - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function Groups_Name() As String
        Try
            Return (objGroups.CastBrowsable.Name)
        Catch ex As Exception
            LogEvent("Groups_Name - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Sub Groups_MoveNext()
        Try
            objGroups.CastBrowsable.MoveNext()
        Catch ex As Exception
            LogEvent("Groups_MoveNext - " + ex.Message, "Error")
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Returns whether the group cursor found the ID.
    ''' </summary>
    Public Function Groups_Seek(ByVal lngGrpID As Long) As Boolean
        Try
            Groups_Seek = objGroups.CastBrowsable.SSeek(lngGrpID)
        Catch ex As Exception
            LogEvent("Groups_Seek - " + ex.Message, "Error")
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' The report list is reloaded before ByGroup is applied, so the grouping always works on fresh
    ''' data rather than stale rows.
    ''' </summary>
    Public Sub Reports_GetByGroup()
        Try
            objReports.Refresh()
            objReports.CastMe.ByGroup()
        Catch ex As Exception
            LogEvent("Reports_GetByGroup - " + ex.Message, "Error")
            Throw ex
        End Try

    End Sub

    Public Function Reports_DataView() As System.Data.DataView
        Try
            ' Hands out the reports' raw data as a DataView, for binding instead of row-by-row
            ' browsing.
            Return objReports.raw_data.DataView
        Catch ex As Exception
            ' Failures here are logged under the label Reports_ReturnDataView, so search the log
            ' for that text.
            LogEvent("Reports_ReturnDataView - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function Reports_EOF() As Boolean
        Try
            Return (objReports.EOF)
        Catch ex As Exception
            LogEvent("Reports_EOF - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function Reports_ID() As Integer
        Try
            ' An ID outside the Integer range makes CInt throw; that error is logged and rethrown
            ' like any other.
            Return (CInt(objReports.ID))
        Catch ex As Exception
            LogEvent("Reports_ID - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function Reports_Name() As String
        Try
            Return (objReports.Name)
        Catch ex As Exception
            LogEvent("Reports_Name - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Sub Reports_MoveNext()
        Try
            objReports.MoveNext()
        Catch ex As Exception
            LogEvent("Reports_MoveNext - " + ex.Message, "Error")
            Throw ex
        End Try
    End Sub

    Public Function Reports_RunReport(ByVal iReportID As Integer, ByVal strUserName As String, ByVal strPassword As String, ByVal iFileFormat As Integer, ByVal strParams As String, Optional ByRef strError As String = "", Optional ByVal strExternalDataFile As String = "") As Integer
        Try
            ' Reloads the report list before running, so the run sees current report definitions;
            ' the integer result comes straight from RunReport.
            objReports.Refresh()
            Return objReports.CastMe.RunReport(iReportID, strUserName, strPassword, iFileFormat, strParams, strExternalDataFile)
        Catch ex As Exception
            LogEvent("Reports_RunReport - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function GetUnionReportChildrenIDs(ByVal unionReportID As Long) As Long()
        Try
            ' Uses a separate report object, so the shared reports cursor keeps its position.
            Dim objReport As New CReport(Me.ConnectionString)
            objReport.CastBrowsable.Refresh()
            objReport.CastBrowsable.SSeek(unionReportID)

            ' Child IDs are read from the entity_id column of the report positioned on
            ' unionReportID.
            Dim childrenIDs As Long() = modReport.GetUnionQueryChildren(objReport, "entity_id")
            objReport = Nothing
            Return childrenIDs
        Catch ex As Exception
            LogEvent("GetUnionReportChildrenIDs - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Shared, so it can be called without an instance; it reads from a new configuration object
    ''' built without a connection string, not from GConfig.
    ''' </summary>
    Public Shared Function SAASMaxQueryRowsAllowed() As Long
        With New CConfiguration()
            Return .SAASMaxQueryRowsAllowed()
        End With
    End Function

    ''' <summary>
    ''' Each call loads a fresh report and positions it on iReportID before reading its union flag.
    ''' </summary>
    Public Function IsUnionReport(ByVal iReportID As Long) As Boolean
        Try
            With New CReport(Me.ConnectionString)
                .CastBrowsable.Refresh()
                .CastBrowsable.SSeek(iReportID)
                Return (.IsUnionReport)
            End With
        Catch ex As Exception
            IsUnionReport = False
            LogEvent("IsUnionReport - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Has no Try block, so errors reach the caller without being logged.
    ''' </summary>
    Public Function GetReportParameters(ByVal reportID As Long) As CReportParameter()
        Dim objCon As CCon
        objCon = New CCon(Me.ConnectionString)

        Dim objReport As New CReport(Me.ConnectionString)
        objReport.CastBrowsable.Refresh()
        objReport.CastBrowsable.SSeek(reportID)

        Dim parameters As CReportParameter() = objReport.GetParameters()

        Return parameters

    End Function

    Public Function GetReportSQL(ByVal iReportID As Integer, ByRef strReportSQL As String, Optional ByRef strError As String = "") As Boolean
        Try
            Dim objCon As CCon
            Dim objReport As CReport
            objCon = New CCon(Me.ConnectionString)
            objReport = New CReport(Me.ConnectionString)

            objReport.CastBrowsable.Refresh()
            objReport.CastBrowsable.SSeek(iReportID)

            ' The report's own connection replaces the one built from the manager's string, so the
            ' date mask and delimiter match the report's database.
            objCon = CType(objReport.MyConnection, CCon)
            strReportSQL = objReport.GetSQL(-1, objCon.DateFormatMask, objCon.DateDelimiter, "SQL", False, Nothing, True, False)
            objReport = Nothing
            objCon = Nothing
            Return True


        Catch ex As Exception
            ' Before the exception is rethrown, its message is copied into strError for callers
            ' who read it after catching.
            strError = ex.Message
            GetReportSQL = False
            LogEvent("GetReportSQL - " + ex.Message, "Error")
            Throw ex
        End Try

    End Function

    Public Function GetReportConnectionString(ByVal iReportID As Integer, ByRef strRptConnStr As String, ByRef strError As String) As Boolean
        Try
            Dim objCon As CCon
            objCon = New CCon(Me.ConnectionString)
            Dim objReport As New CReport(Me.ConnectionString)

            objReport.CastBrowsable.Refresh()
            objReport.CastBrowsable.SSeek(iReportID)

            ' Returns the connection string of the report's own connection, which can differ from
            ' the manager's.
            objCon = CType(objReport.MyConnection, CCon)
            strRptConnStr = objCon.ConnectionString

            objCon = Nothing
            Return True
        Catch ex As Exception
            strError = ex.Message
            GetReportConnectionString = False
            LogEvent("GetReportConnectionString - " + ex.Message, "Error")
            Throw ex
        End Try


    End Function

    Public Function GetReportConnectionDriver(ByVal iReportID As Integer) As String
        Try
            GetReportConnectionDriver = ""

            Dim objReport As New CReport(Me.ConnectionString)

            objReport.CastBrowsable.Refresh()
            ' Gives an empty string when no report has iReportID; otherwise reads driver_name from
            ' the raw data of the report's connection type.
            If objReport.CastBrowsable.SSeek(iReportID) Then
                Dim contype As CConType = CType(objReport.MyConnectionType, CConType)
                Dim driver As String = CStr(contype.raw_data.Item("driver_name").ToString)
                objReport = Nothing
                Return driver
            Else
                Return ""
            End If



        Catch ex As Exception
            GetReportConnectionDriver = ""
            LogEvent("GetReportConnectionDriver - " + ex.Message, "Error")
            Throw ex
        End Try

    End Function

    ''' <summary>
    ''' Must be called before any other RptEntity_ method: until then objRptEntity is Nothing, and
    ''' those methods fail with a logged, rethrown NullReferenceException.
    ''' </summary>
    Public Sub RptEntity_GetByReport(ByVal iReportID As Integer)
        Try
            ' Built without the manager's connection string, unlike the report objects here.
            Dim objGrp As New CRptEntityGrp()

            objGrp.ThisID = 4  'Report Entities = Type 4
            objGrp.CastBrowsable.Refresh()
            objRptEntity = objGrp.CastBrowsable.Children
            ' ReportID is set before Refresh so the reload uses it.
            objRptEntity.CastMe.ReportID = iReportID
            objRptEntity.Refresh()

            ' A second report object is loaded only to read its union flag; the entities above are
            ' already loaded.
            Dim objRpt As New CReport(Me.ConnectionString)
            DirectCast(objRpt, IBrowsable).Refresh()
            DirectCast(objRpt, IBrowsable).SSeek(iReportID)
            'if we are a union report then sort the entities by order then Id
            If CBool(DirectCast(objRpt, IBrowsable).CastMe.IsUnionReport) = True Then
                ' Ties in the entity order are broken by sequence_id.
                objRptEntity.CastMe.Sort = "entity_order, sequence_id"
            End If

        Catch ex As Exception
            LogEvent("RptEntity_GetByReport - " + ex.Message, "Error")
            Throw ex
        End Try
    End Sub

    Public Function RptEntity_EOF() As Boolean
        Try
            Return (objRptEntity.EOF)
        Catch ex As Exception
            LogEvent("RptEntity_EOF - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function RptEntity_ID() As Integer
        Try
            Return (CInt(objRptEntity.ID))
        Catch ex As Exception
            LogEvent("RptEntity_ID - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function RptEntity_Name() As String
        Try
            Return (objRptEntity.Name)
        Catch ex As Exception
            LogEvent("RptEntity_Name - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Sub RptEntity_MoveNext()
        Try
            objRptEntity.MoveNext()
        Catch ex As Exception
            LogEvent("RptEntity_MoveNext - " + ex.Message, "Error")
            Throw ex
        End Try
    End Sub

    Public Function RptEntity_OperatorName() As String
        Try
            Return objRptEntity.CastMe.OperatorName()
        Catch ex As Exception
            LogEvent("RptEntity_OperatorName - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function RptEntity_Comparator() As String
        Try
            Return objRptEntity.CastMe.Comparator()
        Catch ex As Exception
            LogEvent("RptEntity_Comparator - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function RptEntity_IsDate() As Boolean
        Try
            Return objRptEntity.CastMe.IsDate()
        Catch ex As Exception
            LogEvent("RptEntity_IsDate - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    Public Function RptEntity_UseLookup() As Boolean
        Try
            Return objRptEntity.CastMe.UseLookup()
        Catch ex As Exception
            LogEvent("RptEntity_UseLookup - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' No Try block here; RetrieveLookup sets blnMultiLookup through the ByRef argument and returns
    ''' its lookup data as Object.
    ''' </summary>
    Public Function RptEntity_GetLookupData(ByVal iReportID As Integer, ByVal iEntityID As Integer, ByRef blnMultiLookup As Boolean) As Object
        Dim objRpt As CReport

        objRpt = New CReport(Me.ConnectionString)
        objRpt.CastBrowsable.Refresh()
        objRpt.CastBrowsable.SSeek(iReportID)

        RptEntity_GetLookupData = objRpt.RetrieveLookup(iEntityID, blnMultiLookup, False)
    End Function

    Public Function RptEntity_ReportID() As Integer
        Try
            ' Reads report_id from the current entity row; a missing or non-numeric value makes
            ' the conversion throw.
            Return CInt(objRptEntity.raw_data.Item("report_id"))
        Catch ex As Exception
            LogEvent("RptEntity_ReportID - " + ex.Message, "Error")
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Both format lists come from the shared GConfig that InitObjects creates.
    ''' </summary>
    Public Function SupportedFileFormatIDs() As Object
        Return modAdmin.GConfig.SupportedFileFormatID
    End Function
    Public Function SupportedFileFormatDescs() As Object
        Return modAdmin.GConfig.SupportedFileFormatDesc
    End Function

End Class

''' <summary>
''' A data holder with public fields and no behaviour, returned as an array by
''' CReport.GetParameters; it pairs a report and entity with an OLE DB data type, a lookup method,
''' an operator and a default value for the parameter's value.
''' </summary>
Public Class CReportParameter
    Public ID As Long
    Public ReportID As Long
    Public EntityID As Long
    Public Name As String
    Public SQLRepresentation As String
    Public DataType As System.Data.OleDb.OleDbType
    Public LookupMethod As modMetaDataEnum.LookupTypesEnum
    Public LookupMethodInvokeData As Object
    Public SequenceNr As Long
    Public OperatorID As Long
    Public OperatorDesc As String
    Public DefaultValue As String

End Class
