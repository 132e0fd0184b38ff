' Holds the shared globals of the licensing component and derives identifiers for the accounting
' system it is attached to. Main must run first, because it creates GLOB and GData and attaches
' the logger, and the company lookups read the company table through GData.
' GetCompanyNameForUpdateServer, GetCompanyNameForImport and GetSystemID each read the name and
' serial_number of the company row, cache them, and map the pair to a label.
' GetPasswordForSystemID builds on GetSystemID. ASPStub prepares a query object from globals or
' the INI file, and the remaining helpers create a company row, describe a licence type, run a
' process and test for a company.
Imports ADOR
Imports ObvoLor.CommonExtensionsIII
Imports ADOX
Imports PLSERIAL.PLLicence.eSolutionType
Imports ObvoLor.IBrowsableExtensions
Imports ObvoLor.CommonExtensions
Imports PLLIB.ALBICORE

Namespace PLSERIAL
Module modSerial
   ''' <summary>
   ''' Main creates this. GData is read by the company lookups and by CompanyExists, so calling
   ''' those before Main fails on a null reference.
   ''' </summary>
   Public GLOB   As CGlobals
   Public GData  As CData

   Public Const DEMO_VER_ROW_LIMIT = 30

   Public Const G_APP_SCRAMBLE_KEY As String = "<SCRAMBLE_KEY>"

   ''' <summary>
   ''' Path of the INI file whose UPDATE section ASPStub reads. It is not set in this module.
   ''' </summary>
   Public gstrINI As String
   Public glngSolutionIDFromUI As Integer
   ''' <summary>
   ''' When this is non-empty, GetSystemID returns it unchanged and skips the table.
   ''' </summary>
   Public gstrSystemIDFromUI As String
   ''' <summary>
   ''' Used as the suffix or the whole label in some company-name branches. The result is cached, so
   ''' it must be set before the first call that takes those branches.
   ''' </summary>
   Public gstrSystemLicensedCompany As String   
   ''' <summary>
   ''' Turns on the trace lines written through oSignalUI at the end of both company-name lookups.
   ''' </summary>
   Public gblnTracingOn As Boolean
   Public gstrCompanyName As String
   ''' <summary>
   ''' When this is non-empty, ASPStub uses it and gstrUpdateServer instead of the INI values. A
   ''' value in gstrUpdateServer alone is ignored.
   ''' </summary>
   Public gstrHTTPServer As String
   Public gstrUpdateServer As String
   Public gblnPastelLowVer As Boolean
   Public gblnPastelHighVer As Boolean
   Public GRES As New CResxPLPLUGD

   ''' <summary>
   ''' These are solution identifiers 0 to 3. The SolutionID parameters below are compared with
   ''' PLLicence.eSolutionType members, not with these constants.
   ''' </summary>
   Public Const EVDAVIA_SOLUTION_ID As Short = 0
   Public Const PARTNER_2005_SOLUTION_ID As Short = 1
   Public Const EVOLUTION3_SOLUTION_ID As Short = 2
   Public Const SAGE50_SOLUTION_ID As Short = 3
   Public Const IsAllarixBI As Boolean = False
   Public Const IsBICore As Boolean = False

   Public Sub Main()
      Dim lLogging As CLogging
      lLogging = New CLogging
      GLOB = New CGlobals
      GData = New CData
      ' The log goes in the executable's directory, named after the assembly with a .log
      ' extension. WrapPath is applied to the directory before the file name is appended directly.
      lLogging.SetLogFile(WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".log", False)
      GLOB.Logger = lLogging
   End Sub

   Public Function OControlStub() As CControl
      OControlStub = New CControl
   End Function

   ''' <summary>
   ''' Appends a row to the browsable's raw recordset and returns whatever the ID field holds after
   ''' Update. ID is written as 1. Because oBrowsePLCompany is ByRef and set to Nothing at the end,
   ''' the caller's variable is cleared. SerialNumber defaults to an empty string.
   ''' </summary>
   Public Function CreateCompany(ByRef oBrowsePLCompany As PLLIB.IBrowsable, Name As String, Optional ByVal SerialNumber As String = "") As Integer
      Dim oRs As ADOR.Recordset
      Dim oPLCompany As PLCompany

      oRs = oBrowsePLCompany.RawData
      With oRs
         .AddNew()
         .Fields("ID").Value = 1
         .Fields("Name").Value = Name
         .Fields("serial_number").Value = SerialNumber
         .Update()
         CreateCompany = CInt(.Fields("ID").Value)
         oRs = Nothing
      End With
      oPLCompany = Nothing
      oBrowsePLCompany = Nothing
   End Function

   Public Function ASPStub() As CASPQuery
      Dim oQuery As CASPQuery
      oQuery = New CASPQuery
      With oQuery
         ' This string comparison is a non-empty test, because any non-empty value sorts after the
         ' empty string.
         If gstrHTTPServer > "" Then
            .ASPPingServer = gstrUpdateServer
            .ASPServer = gstrHTTPServer
         Else
            .ASPPingServer = GetINIString("UPDATE", "SERVER",       gstrINI)
            .ASPServer     = GetINIString("UPDATE", "HTTPSERVER",   gstrINI)
         End If
         ' The HTTPTimeout value is read from the INI, and an empty read becomes 120 through
         ' MapEmpty. CInt then converts it, so a non-numeric entry raises a conversion error.
         .Timeout = CInt(MapEmpty(GetINIString("UPDATE", "HTTPTimeout", gstrINI), 120))
         .ErrorModuleStub = GLOB.AXLentAdmin
      End With
      ASPStub = oQuery
      oQuery = Nothing
   End Function

   Public Function GetLicTypeDesc(LicTypeID As PLLicence.eLicenseType) As String
      ' Switch tests the pairs in order and returns the text for the first true condition.
      GetLicTypeDesc = CStr(Switch( _
            LicTypeID = PLLicence.eLicenseType.eStdLicense, "Administrator (ADM)", _
            LicTypeID = PLLicence.eLicenseType.ePR1License, "Report Viewer (PR1)", _
            LicTypeID = PLLicence.eLicenseType.ewEBLicense, "Request Server (WEB)", _
            LicTypeID = PLLicence.eLicenseType.eDisabledLicense, "Disabled", _
            LicTypeID = PLLicence.eLicenseType.eRMNGLicense, "Report Manager (RMG)" _
                             ))
   End Function



   Private mstrProductName As String
   Private mstrProductSerialNumber As String
   Private mstrProductNameForImport As String
   Private mstrProductSerialNumberForImport As String

   ''' <summary>
   ''' Builds the label sent to the update server from the company row. The name and serial_number
   ''' are read once into mstrProductName, so later calls reuse the label without re-reading the
   ''' table or re-creating registration objects. For the registration branches, a COM object is
   ''' created by ProgID, told its version (8, 9 or 10) and asked for BaseSerialNo. Example:
   ''' serial_number PARTNER2009 gives the vendor name, PARTNER2009, a colon and the serial from the
   ''' version 10 object.
   ''' </summary>
   Public Function GetCompanyNameForUpdateServer(Optional SolutionID As Integer = -1, Optional ByRef oSignalUI As Object = Nothing) As String
      Dim strPastelSerialNo As String
      Dim oAXLent As Object

      ' A fixed company name held in the globals bypasses both the lookup and the cache.
      If gstrCompanyName = "Sage VIP" Then
         GetCompanyNameForUpdateServer = gstrCompanyName
      Else
         ' A non-empty label from an earlier call is reused, even when SolutionID differs.
         If mstrProductName = "" Then
            mstrProductName = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")
            mstrProductSerialNumber = MapNull(GData.GetDataValue("SELECT serial_number FROM company;"), "")
            If mstrProductName = "PASTEL" And mstrProductSerialNumber = "PARTNER" Then
               oAXLent = TryGetObject("IsActReg.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
               ' Only the Version assignment is shielded from errors. The lines after On Error
               ' GoTo 0 raise errors normally.
               On Error Resume Next
               oAXLent.Version = 8
               On Error GoTo 0
               ' A blank serial from the registration object is reported as Unregistered.
               strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
               mstrProductName = "PASTEL PARTNER : " & strPastelSerialNo
               oAXLent = Nothing
            ElseIf mstrProductName = "PASTEL" And mstrProductSerialNumber = "PARTNER2007" Then
               oAXLent = TryGetObject("IsActReg9.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
               oAXLent.Version = 9
               strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
               mstrProductName = "PASTEL PARTNER2007 : " & strPastelSerialNo
               oAXLent = Nothing
            ElseIf mstrProductName = "PASTEL" And mstrProductSerialNumber = "PARTNER2009" Then
               oAXLent = TryGetObject("IsActReg10.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
               oAXLent.Version = 10
               strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
               mstrProductName = "PASTEL PARTNER2009 : " & strPastelSerialNo
               oAXLent = Nothing
            ElseIf mstrProductName = "PASTEL" And mstrProductSerialNumber = "XPRESS2007" Then
               oAXLent = TryGetObject("IsActReg9.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
               oAXLent.Version = 9
               ' The version 9 object serves this edition too, once IsXpress is set before
               ' BaseSerialNo is read.
               oAXLent.IsXpress = True
               strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
               mstrProductName = "PASTEL XPRESS2007 : " & strPastelSerialNo
               oAXLent = Nothing
            ElseIf mstrProductName = "PASTEL" And mstrProductSerialNumber = "XPRESS2009" Then
               oAXLent = TryGetObject("IsActReg10.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
               oAXLent.Version = 10
               oAXLent.IsXpress = True
               strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
               mstrProductName = "PASTEL XPRESS2009 : " & strPastelSerialNo
               oAXLent = Nothing
            ElseIf mstrProductName = "PASTEL" And mstrProductSerialNumber = "AUDITOR2007" Then
               oAXLent = TryGetObject("IsActReg9.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
               oAXLent.Version = 9
               oAXLent.IsAuditor = True
               strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
               mstrProductName = "PASTEL AUDITOR2007 : " & strPastelSerialNo
               oAXLent = Nothing
            ElseIf mstrProductName = "PASTEL" And mstrProductSerialNumber = "PAYROLL" Then
               oAXLent = TryGetObject("IsActPayrollReg.clsIsActPayrollReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
               strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
               mstrProductName = "PASTEL PAYROLL : " & strPastelSerialNo
               oAXLent = Nothing

            ElseIf mstrProductName = "PASTEL" And mstrProductSerialNumber <> "EVOLUTIONPAYROLL" Then
               mstrProductName = "PASTEL EVOLUTION : " & gstrSystemLicensedCompany
            ElseIf mstrProductName = "PASTEL" Then
               mstrProductName = "PASTEL EVOLUTIONPAYROLL : " & gstrSystemLicensedCompany
            ElseIf mstrProductName = "Softline VIP" Then
               mstrProductName = "Softline VIP PREMIER : " & gstrSystemLicensedCompany
            Else
               ' Names not matched above fall through to SolutionID. If it matches none of these
               ' members, mstrProductName keeps the raw name read from the table.
               If SolutionID = PLLicence.eSolutionType.eSolutionTypeSybizVision5 Then
                  ' Errors are ignored from here on, so a component that cannot be created leaves
                  ' the label as the prefix alone.
                  On Error Resume Next
                  mstrProductName = "SYBIZ VISION 5 : "
                  Dim oBICLink As Object
                  oBICLink = TryGetObject("sbBicLink.cBicLink", True, "CANT_INSTANTIATE_SYBIZ_REG_OBJECT")
                  mstrProductName = mstrProductName & oBICLink.SerialNumber
                  oBICLink = Nothing
               ElseIf SolutionID = eSolutionTypeWageEasy Then
                  On Error Resume Next
                  Dim oWageEasy As Object
                  oWageEasy = TryGetObject("WageEasy.WageEasyIntf", True, "CANT_INSTANTIATE_WAGEEASY_REG_OBJECT")
                  ' The license serial is appended to the raw table name already held in
                  ' mstrProductName.
                  mstrProductName = mstrProductName & oWageEasy.License.SerialNumber
                  oWageEasy = Nothing
               ElseIf SolutionID = ePac3 Then
                  mstrProductName = gstrCompanyName
               End If

            End If
         End If
         GetCompanyNameForUpdateServer = mstrProductName
         ' Errors in the trace call are ignored, so tracing cannot change the returned label.
         On Error Resume Next
         If gblnTracingOn Then
            If Not oSignalUI Is Nothing Then
               oSignalUI.TraceMsgWrite("CompanyNameForUpdateServer :" & mstrProductName)
            End If
         End If
      End If
   End Function

   ''' <summary>
   ''' Performs the same lookup as GetCompanyNameForUpdateServer with its own cache, but returns
   ''' only the registration serial or licensed company, with no product prefix. Where a branch sets
   ''' the label to an empty string, the cache stays empty and every call queries the table again.
   ''' There is no fixed-name bypass and no ePac3 branch, so those cases keep the raw name read from
   ''' the table.
   ''' </summary>
   Public Function GetCompanyNameForImport(Optional SolutionID As Integer = -1, Optional ByRef oSignalUI As Object = Nothing) As String

      Dim strPastelSerialNo As String
      Dim oAXLent As Object

      If mstrProductNameForImport = "" Then
         mstrProductNameForImport = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")
         mstrProductSerialNumberForImport = MapNull(GData.GetDataValue("SELECT serial_number FROM company;"), "")
         If mstrProductNameForImport = "PASTEL" And mstrProductSerialNumberForImport = "PARTNER" Then
            oAXLent = TryGetObject("IsActReg.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
            On Error Resume Next
            oAXLent.Version = 8
            On Error GoTo 0
            strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
            mstrProductNameForImport = strPastelSerialNo
            oAXLent = Nothing
         ElseIf mstrProductNameForImport = "PASTEL" And mstrProductSerialNumberForImport = "PARTNER2007" Then
            oAXLent = TryGetObject("IsActReg9.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
            oAXLent.Version = 9
            strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
            mstrProductNameForImport = strPastelSerialNo
            oAXLent = Nothing
         ElseIf mstrProductNameForImport = "PASTEL" And mstrProductSerialNumberForImport = "PARTNER2009" Then
            oAXLent = TryGetObject("IsActReg10.clsActReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
            oAXLent.Version = 10
            strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
            mstrProductNameForImport = strPastelSerialNo
            oAXLent = Nothing
         ElseIf mstrProductNameForImport = "PASTEL" And mstrProductSerialNumberForImport = "PAYROLL" Then
            oAXLent = TryGetObject("IsActPayrollReg.clsIsActPayrollReg", True, "CANT_INSTANTIATE_PASTEL_REG_OBJECT")
            strPastelSerialNo = MapBlank(oAXLent.BaseSerialNo, "Unregistered")
            mstrProductNameForImport = strPastelSerialNo
            oAXLent = Nothing
         ElseIf mstrProductNameForImport = "PASTEL" And mstrProductSerialNumberForImport = "EVOLUTION" Then
            mstrProductNameForImport = ""
         ElseIf mstrProductNameForImport = "PASTEL" And mstrProductSerialNumberForImport = "EVOLUTIONPAYROLL" Then
            mstrProductNameForImport = ""
         ElseIf mstrProductNameForImport = "Softline VIP" Then
            mstrProductNameForImport = gstrSystemLicensedCompany
         Else
            If SolutionID = PLLicence.eSolutionType.eSolutionTypeSybizVision5 Then
               On Error Resume Next
               ' Starting from empty rather than from the table name means a failed lookup gives
               ' an empty label, and the next call tries again.
               mstrProductNameForImport = ""
               Dim oBICLink As Object
               oBICLink = TryGetObject("sbBicLink.cBicLink", True, "CANT_INSTANTIATE_SYBIZ_REG_OBJECT")
               mstrProductNameForImport = mstrProductNameForImport & oBICLink.SerialNumber
               oBICLink = Nothing
            ElseIf SolutionID = eSolutionTypeWageEasy Then
               On Error Resume Next
               Dim oWageEasy As Object
               oWageEasy = TryGetObject("WageEasy.WageEasyIntf", True, "CANT_INSTANTIATE_WAGEEASY_REG_OBJECT")
               ' Unlike the branch above, this appends to the raw table name.
               mstrProductNameForImport = mstrProductNameForImport & oWageEasy.License.SerialNumber
               oWageEasy = Nothing
            End If
         End If
      End If
      GetCompanyNameForImport = mstrProductNameForImport
      On Error Resume Next
      If gblnTracingOn Then
         If Not oSignalUI Is Nothing Then
            oSignalUI.TraceMsgWrite("CompanyNameForImport :" & mstrProductNameForImport)
         End If
      End If
   End Function
   ''' <summary>
   ''' Returns the UI-supplied ID when one is set. Otherwise it maps the company row's name and
   ''' serial_number to a fixed system ID. The pair lives in Static locals and is re-read only while
   ''' the name is empty. Example: serial_number PARTNER2009 under the matching name returns
   ''' PARTNER10, and any pair not listed returns EVDAVIA.
   ''' </summary>
   Public Function GetSystemID() As String
      If gstrSystemIDFromUI > "" Then
         GetSystemID = gstrSystemIDFromUI
      Else
         Static strEval    As String
         Static strEPerson As String

         If strEval = "" Then
            strEval = MapNull(GData.GetDataValue("SELECT name FROM company;"), "")
            strEPerson = MapNull(GData.GetDataValue("SELECT serial_number FROM company;"), "")
         End If

         If strEval = "PASTEL" And strEPerson = "PARTNER" Then
            GetSystemID = "PARTNER8"
         ElseIf strEval = "PASTEL" And strEPerson = "PARTNER2007" Then
            GetSystemID = "PARTNER9"
         ElseIf strEval = "PASTEL" And strEPerson = "PARTNER2009" Then
            GetSystemID = "PARTNER10"
         ElseIf strEval = "PASTEL" And strEPerson = "PAYROLL" Then
            GetSystemID = "PAYROLL8"
         ElseIf strEval = "PASTEL" And strEPerson = "EVOLUTION" Then
            GetSystemID = "EVOLUTION3"
         ElseIf strEval = "PASTEL" And strEPerson = "EVOLUTIONPAYROLL" Then
            GetSystemID = "EVOLUTIONPAYROLL"
         ElseIf strEval = "Softline VIP" And strEPerson = "PREMIER" Then
            GetSystemID = "VIPPAYROLL2"
         Else
            GetSystemID = "EVDAVIA"
         End If
      End If
   End Function

   ''' <summary>
   ''' Derives the password from GetSystemID using Like prefix patterns, so PARTNER8, PARTNER9 and
   ''' PARTNER10 share one value, and EVOLUTIONPAYROLL matches EVOLUTION*. Any ID not matched, such
   ''' as VIPPAYROLL2, is returned as its own password.
   ''' </summary>
   Public Function GetPasswordForSystemID() As String
      Dim strSystemID As String
      strSystemID = GetSystemID()
      If strSystemID = "EVDAVIA" Then
         ' EVDAVIA has no fixed password, so the user is asked for one.
         GetPasswordForSystemID = Login(frmLogin.eLoginModes.ePasswordOnly, "", "", "").Pswd
      ElseIf strSystemID Like "PARTNER*" Then
         GetPasswordForSystemID = "<PASTEL_PASSWORD>"
      ElseIf strSystemID Like "PAYROLL*" Then
         GetPasswordForSystemID = "<PASTEL_PASSWORD>"
      ElseIf strSystemID Like "EVOLUTION*" Then
         GetPasswordForSystemID = "<EVOLUTION_PASSWORD>"
      Else
         GetPasswordForSystemID = strSystemID
      End If
   End Function

   ''' <summary>
   ''' Runs a command line, waits for it and returns its exit code.
   ''' </summary>
   Public Function ShellAndWait(ByVal CommandLine As String, ByVal WindowStyle As AppWinStyle) As Integer
      ' Shell returns the new process's ID, which is looked up as a Process so the call can block
      ' until that process exits.
      Dim oProc As System.Diagnostics.Process = System.Diagnostics.Process.GetProcessById(Shell(CommandLine, WindowStyle))
      oProc.WaitForExit()
      ShellAndWait = oProc.ExitCode
   End Function

   Public Function CompanyExists() As Boolean
      ' CBool turns the row count into False for zero and True for any other count.
      CompanyExists = CBool(GData.GetDataValue("SELECT COUNT(*) FROM [company]"))
   End Function
End Module
End Namespace
