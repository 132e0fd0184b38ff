Imports Microsoft.Win32

''' <summary>
''' Small helpers the core's classes and forms call by name: messages, SQL text, lists of drivers
''' and cached databases, and field-list lookups.
''' </summary>
Module modCoreHelpers

    Public Const TROUBLE_DESC As String = "If the problem persists, note the details above and contact support."

    ''' <summary>The OEM solutions a repository can be built for (master.oem_system_id).</summary>
    Public Enum sApplications
        eCICS = 11
    End Enum

    ''' <summary>The text of an admin error with its %1 filled in, for handlers that show rather than raise.</summary>
    Public Function GetException(ByVal ErrorCode As String, ByVal Detail As String) As String
        Return GLOB.AXLentAdmin.Errors(ErrorCode).DDescription(New Object() {Detail})
    End Function

    ''' <summary>Shows an error caught in a routine, with the routine's name and a hint.</summary>
    Public Sub msgError(ByVal Routine As String, ByVal ErrObj As ErrObject, ByVal LineNumber As Integer, ByVal Hint As String)
        MsgBox(ErrObj.Description & vbNewLine & vbNewLine & Trim(Routine) & IIf(LineNumber <> 0, " (" & LineNumber & ")", "") & vbNewLine & Hint, MsgBoxStyle.Exclamation, gstrSystemName)
    End Sub

    ''' <summary>Shows an error caught in an edition check, with the line it came from.</summary>
    Public Sub ErrorMsgAL(ByVal LineNumber As String, Optional ByVal ErrorDescription As String = "")
        MsgBox(ErrorDescription & IIf(Val(LineNumber) <> 0, vbNewLine & "(" & LineNumber & ")", ""), MsgBoxStyle.Exclamation, gstrSystemName)
    End Sub

    ''' <summary>
    ''' Shows a data error with the driver's SQL state and native number and where to find help.
    ''' Halt raises it again so the caller stops; Continue lets it go on.
    ''' </summary>
    Public Sub ShowPLError(ByVal Number As Integer, ByVal Source As String, ByVal Description As String, ByVal SQLState As String, ByVal NativeErr As Integer,
                           ByVal AssistMessage As String, ByVal AssistPage As String, Optional ByVal Action As eShowPLError = eShowPLError.Continue)
        If Not gblnUnattendedExec Then
            MsgBox(Description & vbNewLine & vbNewLine & "Number : " & Number & "  SQL State : " & SQLState & "  Native : " & NativeErr & vbNewLine & Source &
                   vbNewLine & vbNewLine & AssistMessage & IIf(AssistPage > "", vbNewLine & AssistPage, ""), MsgBoxStyle.Critical, gstrSystemName)
        End If
        If Action = eShowPLError.Halt Then Err.Raise(Number, Source, Description)
    End Sub

    ''' <summary>Doubles the quotes of a value that goes between quotes in SQL text.</summary>
    Public Function CleanVarSQL(ByVal Value As String) As String
        Return Replace(Value, "'", "''")
    End Function

    ''' <summary>
    ''' Sets the value of each named edit field that holds a zero-length value to Value, so a blank
    ''' entry is stored as that value.
    ''' </summary>
    Public Sub MapZeroLengthCollectionValues(ByRef Fields As Collection, ByVal Names As Object, ByVal Value As Object)
        Dim oField As Object
        For Each oField In Fields
            If IsIn(Names, oField.Name) AndAlso CStr(MapNull(oField.Value, "")) = "" Then oField.Value = Value
        Next
    End Sub

    ''' <summary>The 1-based position of the field called Name in a field collection, 0 when none is.</summary>
    Public Function FindCollectionEntryIndex(ByRef Fields As Collection, ByVal Name As String) As Integer
        For i As Integer = 1 To Fields.Count
            If UCase(Fields(i).Name) = UCase(Name) Then Return i
        Next
        Return 0
    End Function

    ''' <summary>The alias kept for a field, or the field's own name when it has none.</summary>
    Public Function GetVIPFieldAliasValue(ByVal FieldName As String, ByRef Aliases As Collection) As String
        If IsInCollection(Aliases, FieldName) Then Return CStr(Aliases(FieldName))
        Return FieldName
    End Function

    ''' <summary>The names of the ODBC drivers installed on this workstation.</summary>
    Public Function GetDrivers() As Object
        Dim vList As Object = GetODBCDriverList("*")
        If IsNothing(vList) Then Return New Object() {}
        Return Array2DTo1D(vList, 2)
    End Function

    ''' <summary>
    ''' The databases held in the tenant connection cache: one column per database, row 0 the
    ''' tenant and row 1 the catalog.
    ''' </summary>
    Public Function GetCacheDBList() As Object
        Dim rs As ADODB.Recordset = GData.GetDataRecordset("SELECT DISTINCT tenant_id, db_catalog FROM [tenant_conn_cache] ORDER BY db_catalog")
        If rs.EOF And rs.BOF Then GLOB.AXLentAdmin.Errors("NO_TENAT_CACHE_RECORDS").RaiseMe()
        GetCacheDBList = rs.GetRows()
        rs.Close()
    End Function

    ''' <summary>
    ''' The size to give a text field: the defined size of the column in the record, kept between
    ''' Minimum and Maximum; the Maximum when the column reports no size and UseMaximumIfUnknown is set.
    ''' </summary>
    Public Function GetTextFieldSize(ByRef Data As ADODB.Recordset, ByVal FieldName As String, ByVal UseMaximumIfUnknown As Boolean, ByVal Minimum As Integer, ByVal Maximum As Integer) As Integer
        Dim lngSize As Integer = Data.Fields(FieldName).DefinedSize
        If lngSize <= 0 Then Return IIf(UseMaximumIfUnknown, Maximum, Minimum)
        If lngSize < Minimum Then Return Minimum
        If lngSize > Maximum Then Return Maximum
        Return lngSize
    End Function

    ''' <summary>How the child entries of an object are called, e.g. "Report".</summary>
    Public Function GetChildrenTypeDesc(ByRef oBrowse As PLLIB.IBrowsable) As String
        If oBrowse.Children Is Nothing Then Return ""
        Return StrConv(GetObjectTypeCode(oBrowse.Children), VbStrConv.ProperCase)
    End Function

    ''' <summary>The connection string of the connection with this id.</summary>
    Public Function GetConnectionString(ByVal ConnectionID As Integer) As String
        Dim oCon As New CXLentCon
        PLLIBICast_definst.CastXBrowsable(oCon).Refresh()
        PLLIBICast_definst.CastXBrowsable(oCon).SSeek(ConnectionID)
        GetConnectionString = oCon.ConnectionString
    End Function

    ''' <summary>
    ''' The tenant list (-J on the command line) as GetTenantCmd writes it: "{name=value}" pairs,
    ''' each kept as a session variable @name@. A name written with a _public or _private scope
    ''' (GetIntegrationVariablesCmd) is an integration variable as well. Returns the list as given.
    ''' </summary>
    Public Function ParseIntegrationVariablesTenant(ByVal VariableList As String) As String
        Dim vPair As Object
        Dim strName As String
        If Left(VariableList, 1) <> "{" Or Right(VariableList, 1) <> "}" Then Return VariableList
        For Each strEntry As String In Split(Mid(VariableList, 2, Len(VariableList) - 2), "}{")
            vPair = Split(strEntry, "=", 2)
            If UBound(vPair) = 1 Then
                strName = "@" & Replace(Replace(Replace(vPair(0), "@", ""), "_public", ""), "_private", "") & "@"
                GSesh.Item(strName) = vPair(1)
                If InStr(vPair(0), "_p") = 1 Then GIntegrationSesh.Item(strName) = vPair(1)
                If InStr(vPair(0), "_public") = 1 Then GIntegrationSesh.SetPublic(strName)
            End If
        Next
        Return VariableList
    End Function

    ''' <summary>
    ''' Writes a recordset saved as ADO.NET XML (a DataSet) out again as ADO XML, the form the
    ''' renderer opens.
    ''' </summary>
    Public Sub ConvertADONETXMLFileToADORXMLFile(ByVal ADONETFile As String, ByVal ADORFile As String)
        Dim ds As New DataSet
        ds.ReadXml(ADONETFile)
        Dim rs As New ADODB.Recordset
        Dim tbl As DataTable = ds.Tables(0)
        For Each col As DataColumn In tbl.Columns
            rs.Fields.Append(col.ColumnName, ADODB.DataTypeEnum.adVarWChar, 4000, ADODB.FieldAttributeEnum.adFldIsNullable)
        Next
        rs.Open()
        For Each row As DataRow In tbl.Rows
            rs.AddNew()
            For Each col As DataColumn In tbl.Columns
                rs.Fields(col.ColumnName).Value = row(col)
            Next
            rs.Update()
        Next
        If DoesFileExist(ADORFile, False) Then Kill(ADORFile)
        rs.Save(ADORFile, ADODB.PersistFormatEnum.adPersistXML)
        rs.Close()
    End Sub

End Module

''' <summary>The kinds of entry in the accesor table (type_id).</summary>
Public Class GSecurityEnums
    Public Enum eAccesType
        eUSER = 1
    End Enum
End Class

''' <summary>A message an object hands to the explorer.</summary>
Friend Interface IMessage
End Interface

''' <summary>Stops a rich text box flickering while its text is rewritten: it is painted through a buffer.</summary>
Friend Class RichTextBoxDeFlickerer
    Public Sub New(ByVal Box As TextBoxBase)
        GetType(Control).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(Box, True, Nothing)
    End Sub
End Class

''' <summary>
''' Keeps a list's selection when the list is filled again: the text of the last selected item is
''' remembered and selected again when the list is shown or entered with nothing selected.
''' </summary>
Friend Class ListViewSelectionPersister
    Private WithEvents mList As ListView
    Private mstrSelected As String

    Public Sub New(ByVal List As ListView)
        mList = List
        If List.FocusedItem IsNot Nothing Then mstrSelected = List.FocusedItem.Text
    End Sub

    Private Sub mList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles mList.SelectedIndexChanged
        If mList.SelectedItems.Count > 0 Then mstrSelected = mList.SelectedItems(0).Text
    End Sub

    Private Sub Restore(ByVal sender As Object, ByVal e As EventArgs) Handles mList.Enter, mList.VisibleChanged
        If mList.SelectedItems.Count > 0 Or mstrSelected = "" Then Exit Sub
        Dim oItem As ListViewItem = mList.FindItemWithText(mstrSelected, False, 0, False)
        If oItem IsNot Nothing Then
            oItem.Selected = True
            oItem.Focused = True
            oItem.EnsureVisible()
        End If
    End Sub
End Class

''' <summary>Shows the simple progress window, as the export library does.</summary>
Friend Class ProgressHelper
    Public Shared Sub ShowSimpleProgress(ByVal Value As Integer, ByVal Max As Integer, ByVal Min As Integer, ByVal Title As String, Optional ByVal MarqueStyle As Boolean = False)
        ObvoLor.modSimpleStatus.ShowSimpleProgress(Value, Max, Min, Title)
    End Sub
End Class
