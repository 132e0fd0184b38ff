' Lets the user pick ODBC data sources or drivers and creates system DSNs. Lists arrive as
' two-dimensional arrays whose row 2 holds the name. They are wrapped as an IBrowsable and shown
' through UserSelectMultiple, and the chosen row indices are mapped back to names. DSN lists come
' from a late-bound GALVALIO.CDSN object and driver lists from GetODBCDriverList.
' UserSelectMYOBODBCDriver loads an alias file and passes it to UserSelectODBCDriver, which
' displays the aliases but returns the real driver names.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Win32
Imports System.Runtime.InteropServices
Imports PLLIB
Module modDSN
	' GALVALIO.DLL MODULE

    Public Const CLSID_DSN_TOOL As String = "GALVALIO.CDSN"
    Public Const CLSID_DSN_TOOL_DLL As String = "GALVALIO.DLL"
    Public Const CLSID_DSN_TOOL_DESC As String = "Evdavia System DSN Selection Tool"
	
	''' <summary>
	''' lpszAttributes is a ByVal String, so it is marshalled as a null-terminated ANSI string, and
	''' CreateDSN relies on that terminator.
	''' </summary>
	Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" (ByVal hWndParent As Integer, ByVal fRequest As Integer, ByVal lpszDriver As String, ByVal lpszAttributes As String) As Integer
	Private Const ODBC_ADD_SYS_DSN As Short = 4
	
	''' <summary>
	''' With single selection it returns a DSN name, or an empty string if nothing is chosen. With
	''' Multiple it returns an array of names, and the result stays Nothing if nothing is chosen.
	''' </summary>
	Public Function UserSelectDSN(Optional ByVal Multiple As Boolean = False, Optional ByVal DriverFilter As String = "", Optional ByVal SelectScreenWidth As Integer = 6000, Optional ByVal SelectScreenHeight As Integer = 4000, Optional ByRef ParentForm As Object = Nothing) As Object
		Dim i As Integer
		Dim objDSNSelect As Object = New GALVALIO.CDSN
        Dim vDSNList, vDSNSelectList As Object

		With objDSNSelect
			If Not objDSNSelect Is Nothing Then
				
				' Any of these catch-all values fetches the list with no filter argument; any
				' other value goes to GetDSNList as given.
				If IsIn(New Object() {"", "*", "%", "All", "ALL"}, DriverFilter) Then
                    vDSNList = .GetDSNList()

                Else
                    vDSNList = .GetDSNList(DriverFilter)

                End If
				
				If IsArray(vDSNList) Then
                    Dim lblID As String = "id"
                    Dim lblName As String = "name"
                    Dim lblDriver As String = "Driver"
                    Dim AAssayUSIBrow As IBrowsable
                    AAssayUSIBrow = ArrayToIBrowsable(vDSNList, lblID, lblName, lblDriver)

                    ' The dialog returns row indices into vDSNList, not names. The last two size
                    ' entries split the width less 1000 in a 40/60 ratio, so the default 6000
                    ' gives 2000 and 3000.
                    vDSNSelectList = UserSelectMultiple(AAssayUSIBrow, True, IIf(Multiple, enumSelectMode.eSelectMultipleExtra, enumSelectMode.eSelectExtra), GLOB.AXLentAdmin.GetLabel("PROMPT_SELECT_DSN"), New Object() {lblDriver}, Nothing, ParentForm, 0, "", New Object() {SelectScreenWidth, SelectScreenHeight, 0.4 * (SelectScreenWidth - 1000), 0.6 * (SelectScreenWidth - 1000)}, , , LookupButtonMode.eLookupCombo)
                Else

                    Call GLOB.AXLentAdmin.Errors("NO_DSNS_FOR_FILTER").RaiseMe(New Object() {DriverFilter})
                End If
				
				If Multiple Then
                    If IsArray(vDSNSelectList) Then
                        For i = LBound(vDSNSelectList) To UBound(vDSNSelectList)
                            ' Each chosen index is overwritten in place by the DSN name in row 2.
                            vDSNSelectList(i) = vDSNList(2, vDSNSelectList(i))

                        Next i
                        UserSelectDSN = vDSNSelectList
                    End If
				Else
					If IsArray(vDSNSelectList) Then

                        ' In single mode only the last index in the returned array is used.
                        UserSelectDSN = vDSNList(2, vDSNSelectList(UBound(vDSNSelectList)))
                    Else
						UserSelectDSN = ""
					End If

                End If
                Exit Function

            Else

                Call GLOB.AXLentAdmin.Errors.Item("EVDAVIA_LIBRARY_NOT_REGISTERED").RaiseMe(New Object() {CLSID_DSN_TOOL_DLL & " (" & CLSID_DSN_TOOL_DESC & ")"})

            End If
		End With
	End Function
	
	''' <summary>
	''' The alias pass keeps each original name in row 3, and both return paths read row 3, so
	''' callers get driver names rather than the aliases shown.
	''' </summary>
	Public Function UserSelectODBCDriver(Optional ByVal Multiple As Boolean = False, Optional ByVal DriverFilter As String = "", Optional ByVal SelectScreenWidth As Integer = 6000, Optional ByVal SelectScreenHeight As Integer = 4000, Optional ByRef ParentForm As Object = Nothing, Optional ByRef DriverAlliasCollection As Collection = Nothing) As Object
		Dim vDSNList As Object
		Dim i As Integer
		Dim vDSNSelectList As Object
		
        If gblnTracing Then Call TraceLogMsg("PROC: UserSelectODBCDriver", "REP STATUS")
        If IsIn(New Object() {"", "*", "%", "All", "ALL"}, DriverFilter) Then
			vDSNList = GetODBCDriverList("*")
			
		Else
			vDSNList = GetODBCDriverList(DriverFilter)
			
		End If
		
		' When GetODBCDriverList returns Nothing, the Else branch raises
		' NO_ODBC_DRIVERS_CONTAINING rather than NO_DSNS_FOR_FILTER.
		If Not IsNothing(vDSNList) Then
            If gblnTracing Then Call TraceLogMsg("Retrieved " & CStr(UBound(vDSNList, 1)) & " drivers", "REP STATUS")
            If Not DriverAlliasCollection Is Nothing Then
                If gblnTracing Then Call TraceLogMsg("Filtering drivers", "REP STATUS")
                ' Row 2 is what the dialog displays. Row 3 first receives the original name, and
                ' row 2 is then replaced by the item whose key equals the trimmed name. A driver
                ' keyed to the item MYOB is therefore listed as MYOB, while row 3 still holds its
                ' real name.
                For i = LBound(vDSNList, 2) To UBound(vDSNList, 2)
                    vDSNList(3, i) = vDSNList(2, i)
                    If IsInCollection(DriverAlliasCollection, Trim(vDSNList(2, i))) Then

                        vDSNList(2, i) = DriverAlliasCollection(Trim(vDSNList(2, i)))
                    End If
                Next i

            End If

            If IsArray(vDSNList) Then
                If gblnTracing Then Call TraceLogMsg("User Select drivers", "REP STATUS")
                Dim lblID As String = "id"
                Dim lblName As String = "Name"
                Dim lblDriver As String = "Driver"
                Dim AAssayUSIBrow As IBrowsable
                AAssayUSIBrow = ArrayToIBrowsable(vDSNList, lblID, lblName, lblDriver)

                vDSNSelectList = UserSelectMultiple(AAssayUSIBrow, True, IIf(Multiple, enumSelectMode.eSelectMultipleExtra, enumSelectMode.eSelectExtra), GLOB.AXLentAdmin.GetLabel("PROMPT_SELECT_ODBC_DRIVER"), New Object() {lblDriver}, Nothing, ParentForm, 0, "", New Object() {SelectScreenWidth, SelectScreenHeight, 0.4 * (SelectScreenWidth - 1000), 0.6 * (SelectScreenWidth - 1000)}, , , LookupButtonMode.eLookupCombo, , , "Name", , , , , True)
                If gblnTracing Then Call TraceLogMsg("End User Select drivers", "REP STATUS")
            Else
                Call GLOB.AXLentAdmin.Errors.Item("NO_DSNS_FOR_FILTER").RaiseMe(New Object() {DriverFilter})
            End If

            If Multiple Then
                If IsArray(vDSNSelectList) Then
                    For i = LBound(vDSNSelectList) To UBound(vDSNSelectList)
                        vDSNSelectList(i) = vDSNList(3, vDSNSelectList(i))

                    Next i
                    UserSelectODBCDriver = vDSNSelectList
                End If
            Else
                If IsArray(vDSNSelectList) Then
                    If gblnTracing Then Call TraceLogMsg("Return Selected Driver : " & vDSNList(3, vDSNSelectList(UBound(vDSNSelectList))), "REP STATUS")
                    UserSelectODBCDriver = vDSNList(3, vDSNSelectList(UBound(vDSNSelectList)))
                Else
                    UserSelectODBCDriver = ""
                End If
            End If
            Exit Function

        Else
            If gblnTracing Then Call TraceLogMsg("No drivers for Wildcard", "REP STATUS")
            Call GLOB.AXLentAdmin.Errors.Item("NO_ODBC_DRIVERS_CONTAINING").RaiseMe(New Object() {DriverFilter})
        End If
		
	End Function
	
	
	''' <summary>
	''' Compares DSNName with row 2 of each listed DSN, ignoring case, and stops at the first match.
	''' Returns False when the list is not an array. Driver defaults to ALL, so DSNs for every
	''' driver are searched.
	''' </summary>
	Public Function DoesDSNExist(ByVal DSNName As String, Optional ByVal Driver As String = "ALL") As Boolean
		Dim i As Integer
		Dim objDSNSelect As Object = New GALVALIO.CDSN
		Dim vDSNList As Object
		
		With objDSNSelect
			If Not objDSNSelect Is Nothing Then
				vDSNList = .GetDSNList(Driver)
			End If
		End With
		objDSNSelect = Nothing
		
		DoesDSNExist = False
		
		If IsArray(vDSNList) Then
			For i = LBound(vDSNList, 2) To UBound(vDSNList, 2)
				If UCase(vDSNList(2, i)) = UCase(DSNName) Then
					DoesDSNExist = True
					Exit For
				End If
			Next i
		End If
	End Function
	
	Public Function CreateDSN(ByRef DSNName As String, ByRef Driver As String, ByVal Attributes As Object) As Boolean
		Dim i As Integer
		Dim DSNAttributes As String
		
		' Builds the keyword=value list SQLConfigDataSource expects, with each entry ending in a
		' null character and the marshalled terminator closing the list. DSNName Sales with
		' Attributes {"SERVER=db1"} gives DSN=Sales, null, SERVER=db1, null.
		DSNAttributes = "DSN=" & DSNName & vbNullChar
		If IsArray(Attributes) Then
			For i = LBound(Attributes) To UBound(Attributes)
				DSNAttributes = DSNAttributes & Attributes(i) & vbNullChar
			Next i
		End If
		
		' A zero window handle adds the system DSN without showing a dialog, and a nonzero return
		' converts to True.
		CreateDSN = SQLConfigDataSource(0, ODBC_ADD_SYS_DSN, Driver, DSNAttributes)
		
		
	End Function
	
	Public Function GetDSNList(Optional ByVal DriverFilter As String = "") As Object
		Dim objDSNSelect As Object = New GALVALIO.CDSN
		With objDSNSelect
			If Not objDSNSelect Is Nothing Then
				' An empty filter becomes All, so the tool always receives an explicit filter.
				GetDSNList = .GetDSNList(IIf(DriverFilter = "", "All", DriverFilter))
			End If
		End With
		objDSNSelect = Nothing
		
	End Function
''' <summary>
''' Aliases come from MYOBDRIVERS.TXT in the application directory, one per CRLF-separated line. If
''' the file is missing, the collection passed on is empty but not Nothing, so names show unaliased
''' and the result still comes from row 3.
''' </summary>
Function UserSelectMYOBODBCDriver() As String
    Dim DriverAlliasCollection As New Collection
    'user select filtered on “*MYO*” and display collection items on screen, return id item
    Dim vSplit As Object
    Dim vAlias As Object
    Dim lngCount As Object
    Dim strFileContents As String
    Dim strAlliasFile As String = (My.Application.Info.DirectoryPath & "\" & "MYOBDRIVERS.TXT")
    If gblnTracing Then Call TraceLogMsg(My.Application.Info.DirectoryPath & "\" & "MYOBDRIVERS.TXT", "REP STATUS")
    If DoesFileExist(strAlliasFile) Then

        If gblnTracing Then Call TraceLogMsg(My.Application.Info.DirectoryPath & "\" & "MYOBDRIVERS.TXT EXISTS", "REP STATUS")
        strFileContents = CStr(GetFileAsString(My.Application.Info.DirectoryPath & "\" & "MYOBDRIVERS.TXT"))
        If gblnTracing Then Call TraceLogMsg(strFileContents, "REP STATUS")
        vSplit = Split(strFileContents, vbCrLf)

        If IsArray(vSplit) Then
            For lngCount = LBound(vSplit) To UBound(vSplit)

                ' Text before the first "=" becomes the key and text after the last "=" becomes
                ' the item. A line without "=" maps to itself. Blank keys and keys that repeat
                ' are skipped, so the first entry for a driver is kept.
                vAlias = Split(vSplit(lngCount), "=")
                ' Keys are stored untrimmed, but UserSelectODBCDriver looks them up by the trimmed
                ' driver name, so a key with surrounding spaces never matches.
                If IsArray(vAlias) AndAlso Len(vAlias(LBound(vAlias))) > 0 AndAlso Not IsInCollection(DriverAlliasCollection, vAlias(LBound(vAlias))) Then
                    If gblnTracing Then Call TraceLogMsg("ADD ALIAS : " & vAlias(UBound(vAlias)) & " : " & vAlias(LBound(vAlias)), "REP STATUS")
                    DriverAlliasCollection.Add(vAlias(UBound(vAlias)), vAlias(LBound(vAlias)))

                End If
            Next lngCount
        End If
    End If

    ' ID codes are the full driver names.
    UserSelectMYOBODBCDriver = UserSelectODBCDriver(DriverFilter:="*MYO*", SelectScreenWidth:=8000, DriverAlliasCollection:=DriverAlliasCollection)

End Function
	
End Module
