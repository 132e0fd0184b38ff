Option Strict Off
Option Explicit On

Module modDotNetAddOns


  ''' <summary>
  ''' Returns Nothing, and raises no error, when SVDConn gives an empty connection string. The
  ''' runtime check runs first, so a missing .NET 2.0 is reported even when there is no connection.
  ''' </summary>
  Private Function GetSchedulerToolObject() As Object
       Dim strConnect As String
       Dim strSQLError As String = ""
       Dim objScheduler As Object

       ' Ensure at least .NET framework 2.0 or greater is installed on the client
       ' error raised if not available
       Call AssertDotNet2OrGreaterInstalled()

100:     strConnect = SVDConn(strSQLError)
102:     If strConnect > "" Then
           'is the scheduler available? (registered)
           'may not be if ODBC connection does not refer to Reporting database
104:         If IsComponentRegistered("EvdaviaScheduler.ALSchedulerModeller", "") Then
106:             objScheduler = CreateObject("EvdaviaScheduler.ALSchedulerModeller")
110:             objScheduler.ConnectionString = strConnect

112:             GetSchedulerToolObject = objScheduler
114:             objScheduler = Nothing
           Else
               ' unregistered file - raise error
116:             GLOB.AXLentAdmin.Errors("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {"EvdaviaScheduler.dll (Report Scheduler Tool)"})
           End If
       End If
   End Function

   Public Sub LaunchSchedulerTool()
       Dim schedulerTool As Object

122:     schedulerTool = GetSchedulerToolObject()
       schedulerTool.ShowScheduler()
       schedulerTool = Nothing
   End Sub

   ' Schedules scheduler off through a visual interface
   Public Sub ScheduleReport(ByVal ScheduleName As String, ByVal ReportID As Integer, ByVal ParameterString As String, Optional ByVal OnDays As String = "MON,TUE,WED,THU,FRI", Optional ByVal AtHours As String = "8,12,17", Optional ByVal Disable As Boolean = False, Optional ByVal ShowForEdit As Boolean = False)
       Dim schedulerTool As Object

       schedulerTool = GetSchedulerToolObject()
       If schedulerTool Is Nothing Then Exit Sub


     With schedulerTool
           .ScheduleReport(ScheduleName, ReportID, ParameterString, OnDays, AtHours, Disable, ShowForEdit)
       End With
       schedulerTool = Nothing
   End Sub

   Public Function GetUserSelectScheduleDetails()
       Dim objScheduler As Object

       objScheduler = GetSchedulerToolObject()
       If Not objScheduler Is Nothing Then GetUserSelectScheduleDetails = objScheduler.GetUserSelectScheduleDetails
       objScheduler = Nothing

   End Function

   Public Sub ScheduleReportAndFrequency(ByVal ScheduleName As String, ByVal ReportID As Integer, ByVal ParameterString As String, Optional ShowForEdit As Boolean = False)

       Dim objSchedule As Object

       ' Nothing means no schedule details were returned, and then nothing is scheduled.
       objSchedule = GetUserSelectScheduleDetails()

       If Not objSchedule Is Nothing Then
           ' Disable keeps its default of False. The chosen days and hours replace the weekday
           ' and 8,12,17 defaults.
           ScheduleReport(ScheduleName, ReportID, ParameterString, objSchedule.RunOnDays, objSchedule.RunAtHours, , ShowForEdit)
       End If
       objSchedule = Nothing

   End Sub


   ' Returns the latest version of .NET ("major.minor.build") installed
   Public Function GetLatestDotNetFrameworkVersionOnClient() As String
       Dim lc_LatestVersion As String = ""

       Dim saUserAgent As Object
       Dim sUserAgent As String

       Dim I As Short

       Dim sSplitArray As Object
       Dim sMajor As String
       Dim sMinor As String
       Dim sBuild As String
       Dim sRevision As String

       Dim sLatestMajor As String = ""
       Dim sLatestMinor As String = ""
       Dim sLatestBuild As String = ""
       Dim sLatestRevision As String = ""

       If gblnTracing Then TraceLogMsg("In GetLatestDotNetFrameworkVersionOnClient", "CALL ROUTINE")

       saUserAgent = GetRegKeyDataArray(HKEY_LOCAL_MACHINE, "SOFTWARE\Microsoft\Windows\CurrentVersion\Internet Settings\5.0\User Agent\Post Platform", False)

       ' Entries run along the second dimension, and each entry is read from row 0.
       For I = LBound(saUserAgent, 2) To UBound(saUserAgent, 2)
           'UPGRADE_WARNING: Couldn't resolve default property of object saUserAgent(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
           sUserAgent = UCase(saUserAgent(0, I))
           ' The text is upper-cased before the Like test, so the match ignores case. Entries not
           ' starting with ".NET CLR" are skipped.
           If sUserAgent Like ".NET CLR*" Then
               ' The connection string is set before the object is returned, so every caller's
               ' scheduler works against the SVDConn database.
               sUserAgent = Replace(sUserAgent, ".NET CLR ", "") 'removes common presucor on all result
               sSplitArray = Split(sUserAgent, ".")
               If IsArray(sSplitArray) Then
                   'major, minor, build eg 1.3.9542
                   sMajor = ""
                   sMinor = ""
                   sBuild = ""
                   sRevision = ""
                   'UPGRADE_WARNING: Couldn't resolve default property of object sSplitArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                   sMajor = sSplitArray(0) ' ex. "1"
                   ' A version with fewer parts, such as "2.0", leaves the missing parts empty,
                   ' and empty ranks lowest.
                   If UBound(CType(sSplitArray, Array)) >= 1 Then
                       'UPGRADE_WARNING: Couldn't resolve default property of object sSplitArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                       sMinor = sSplitArray(1) ' ex. "3"
                   End If
                   If UBound(CType(sSplitArray, Array)) >= 2 Then
                       'UPGRADE_WARNING: Couldn't resolve default property of object sSplitArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                       sBuild = sSplitArray(2) ' ex. "9542"
                   End If
                   If UBound(CType(sSplitArray, Array)) >= 3 Then
                       'UPGRADE_WARNING: Couldn't resolve default property of object sSplitArray(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                       sRevision = sSplitArray(3)
                   End If

                   ' Parts are compared as text, in the order major, minor, build, then the
                   ' fourth part.
                   If sMajor > sLatestMajor Or
     (sMajor = sLatestMajor And sMinor > sLatestMinor) Or
     (sMajor = sLatestMajor And sMinor = sLatestMinor And sBuild > sLatestBuild) Or
     (sMajor = sLatestMajor And sMinor = sLatestMinor And sBuild = sLatestBuild And sRevision > sLatestRevision) Then
                       sLatestMajor = sMajor
                       sLatestMinor = sMinor
                       sLatestBuild = sBuild
                       sLatestRevision = sRevision

                       lc_LatestVersion = sUserAgent
                   End If

               End If
           End If
       Next

       ' This is an empty string when no ".NET CLR" entry was found.
       GetLatestDotNetFrameworkVersionOnClient = lc_LatestVersion


   End Function

   ' Tests if there is a .NET 2.0 or above available on the computer
   Public Sub AssertDotNet2OrGreaterInstalled()
       Dim sLatestVersion As String

       ' Calculate the latest version running on users client
       sLatestVersion = GetLatestDotNetFrameworkVersionOnClient()

       ' We'll assume any .NET framework from 3 onwards is compatible for running Evdavia as .NET 2
       If Val(Replace(Microsoft.VisualBasic.Left(sLatestVersion, 3), ".", "")) < 20 Then
           ' For "2.0.50727", Left gives "2.0", which becomes 20 and passes. "1.1.4322" gives 11
           ' and raises. An empty version gives Val 0 and also raises.
           modIxsaNixAdmin.GLOB.AXLentAdmin.Errors("DOT_NET_VERSION_X_REQUIRED").RaiseMe(New Object() {"2.0"})
       End If

   End Sub

End Module
