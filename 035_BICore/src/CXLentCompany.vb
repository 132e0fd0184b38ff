' Exposes the company table as a browsable, editable node for the browsing tree, backed by one ADO
' recordset held in rstData. Refresh must run before any navigation or field property, because it
' sets the level from the parent and opens the recordset that BOF, EOF, ID, Name, SSeek and the
' Move methods read. EditFields describes the columns an editor may show, and Update hands the
' changed values to a shared routine. DeSerialise and SetInstallKey write straight to the company
' table inside a transaction; on failure they roll back and re-raise through the shared error
' stack.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class CXLentCompany
	Implements PLLIB.IBrowsable
	Implements PLLIB.IEditable
	Implements PLLIB.IDisplay
	

	''' <summary>
	''' Recordset of every company row. It is Nothing until Refresh runs and is replaced on each
	''' Refresh.
	''' </summary>
	Private rstData As ADODB.Recordset
Private moParent As PLLib.IBrowsable
Private moChildren As PLLib.IBrowsable
''' <summary>
''' Depth of this node in the browse tree, which Refresh sets from the parent's level.
''' </summary>
Private mlngExplorerLevel As Integer 'UPGRADE_NOTE: Level was upgraded to mlngExplorerLevel. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="A9E4979A-37FA-4718-9994-97DD76ED70A7"'
	
	''' <summary>
	''' Closes the recordset only if it is open, because closing a closed ADO recordset raises an
	''' error. On Error Resume Next keeps any other failure from escaping teardown.
	''' </summary>
	Private Sub Class_Terminate()
		'UPGRADE_NOTE: When a class is terminated, all objects declared within that class are set to Nothing. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		On Error Resume Next
		'Tidy up any objects being held from previous spawnings
		If Not rstData Is Nothing Then
			If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
		End If
        rstData = Nothing
	End Sub

    ReadOnly Property BOF() As Boolean Implements PLLib.IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property
	
    ReadOnly Property Children() As PLLib.IBrowsable Implements PLLib.IBrowsable.Children
        Get
            Children = moChildren
        End Get
    End Property
	
    ReadOnly Property Item(ByVal Name As String) As Object Implements PLLib.IBrowsable.Item
        Get
        End Get
    End Property
	
    ReadOnly Property EOF() As Boolean Implements PLLib.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property
	
    ''' <summary>
    ''' Reads the current row, so it raises if the cursor is at BOF or EOF or if Refresh has not yet
    ''' opened the recordset.
    ''' </summary>
    ReadOnly Property ID() As Integer Implements PLLib.IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property
	
    Property Level() As Integer Implements PLLib.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
		
		Set(ByVal Value As Integer)
			mlngExplorerLevel = Value
		End Set
    End Property
	
    ReadOnly Property Name() As String Implements PLLib.IBrowsable.Name
        Get
            ' When the session flag SQLCESVD is set, the value is read through GetSQLCESafeValue
            ' instead of straight from the field.
            If Not GSesh("SQLCESVD") Then
                Name = rstData.Fields("Name").Value
            Else
                Name = GetSQLCESafeValue(rstData, "Name")
            End If
        End Get
    End Property
	
    ReadOnly Property NoData() As Boolean Implements PLLib.IBrowsable.NoData
        Get
            ' Both flags are true together only for an empty recordset, such as a company table
            ' with zero rows.
            NoData = rstData.EOF And rstData.BOF
        End Get
    End Property
	
    Property Parent() As PLLib.IBrowsable Implements PLLib.IBrowsable.Parent
        Get
            Parent = moParent
        End Get
		
		Set(ByVal Value As PLLib.IBrowsable)
			moParent = Value
		End Set
    End Property
	
    ReadOnly Property RawData() As ADOR.Recordset Implements PLLib.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property
	
    ReadOnly Property TypeKEY() As String Implements PLLib.IBrowsable.TypeKEY
        Get
            ' Fixed key for this node type. TypeName supplies the display label instead, looked up
            ' from OBJ_COMPANY.
            TypeKEY = "Company"
        End Get
    End Property
	
    ReadOnly Property TypeName() As String Implements PLLib.IBrowsable.TypeName
        Get
            TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_COMPANY", Nothing)
        End Get
    End Property
	
    ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLib.IDisplay.LargeIcon
        Get
        End Get
    End Property
	
    ReadOnly Property Preview() As stdole.StdPicture Implements PLLib.IDisplay.Preview
        Get
        End Get
    End Property
	
    ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLib.IDisplay.SmallIcon
        Get
            SmallIcon = TryGetIcon("inventory.gif")
        End Get
    End Property
	
    ReadOnly Property EditFields() As Collection Implements PLLib.IEditable.EditFields
        Get
            EditFields = New Collection
            With EditFields
                ' Each entry is keyed by its lower-case column name. ID uses emNoAccess, so it is
                ' listed but not editable, while name and serial_number get text boxes with 1000
                ' as the size argument.
                .Add(FieldFactory("ID", "Company ID", trnFieldTypes.adInteger, 100, PLLib.enumEditMethod.emNoAccess, False, Nothing, Nothing, ""), "id")
                .Add(FieldFactory("name", "Name", trnFieldTypes.adVarChar, 1000, PLLib.enumEditMethod.emTextBox, False, Nothing, Nothing, ""), "name")
                .Add(FieldFactory("serial_number", "serial_number", trnFieldTypes.adVarChar, 1000, PLLib.enumEditMethod.emTextBox, False, Nothing, Nothing, ""), "serial_number")
			End With
			
		End Get
	End Property
	
	Private Sub IBrowsable_MoveFirst() Implements PLLib.IBrowsable.MoveFirst
		rstData.MoveFirst()
	End Sub
	
	Private Sub IBrowsable_MoveLast() Implements PLLib.IBrowsable.MoveLast
		rstData.MoveLast()
	End Sub
	
	Private Sub IBrowsable_MoveNext() Implements PLLib.IBrowsable.MoveNext
		rstData.MoveNext()
	End Sub
	
	Private Sub IBrowsable_MovePrevious() Implements PLLib.IBrowsable.MovePrevious
	End Sub
	
	''' <summary>
	''' The level becomes the parent's level plus one, so a parent at level 2 puts this node at 3.
	''' With no parent the node is a root at 0. Any open recordset is closed before being replaced,
	''' so the old one is not left open.
	''' </summary>
	Private Sub IBrowsable_Refresh() Implements PLLib.IBrowsable.Refresh
		'Use the members of this class to populate the browsing tree.
		Dim strSQL As String
		
		'Set the node's level to be one greater than the parent's node. This isn't hard and fast
		'since the parent/child structure is dictating (e.g. folder as the parent node) otherwise it's a fixed
		'level for new node (e.g. package level)
		If Not moParent Is Nothing Then
			Level = moParent.Level + 1
		Else
			Level = 0
		End If
		If Not rstData Is Nothing Then
			If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then rstData.Close()
		End If
		'Instantiate the list of members
		strSQL = "SELECT co.* " & vbNewLine & "FROM company co" & vbNewLine
		' Under the SQLCESVD session flag the table name is passed along with the query.
		If Not GSesh("SQLCESVD") Then
			rstData = GData.GetUpdateableRecordset(strSQL)
		Else
			rstData = GData.GetUpdateableRecordset(strSQL, "company")
		End If
		Dim lngView As enumRptEntityGroups
	End Sub
	
    ''' <summary>
    ''' Clears any filter and rewinds first, so the search covers every row rather than only those
    ''' an earlier filter or cursor position left reachable. The result is true when
    ''' SeekRecordsetByFieldValue leaves the cursor on a row and false when it runs to EOF. On an
    ''' empty recordset, MoveFirst raises instead of returning false.
    ''' </summary>
    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements PLLib.IBrowsable.SSeek
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()
        SeekRecordsetByFieldValue(rstData, "ID", ID)
        IBrowsable_SSeek = Not rstData.EOF
    End Function
	
	
	Private Sub IDeletable_Delete()
		
		' Deletion is delegated to DeleteIBrowsableIfNoChildren, which receives this node.
		DeleteIBrowsableIfNoChildren(Me)
	End Sub
	
    Private Sub IEditable_Update(ByVal Fields As Collection) Implements PLLib.IEditable.Update
        ' Passes the edited fields and this object to the shared update routine, which defines
        ' what the remaining flags mean.
        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
	End Sub
	
    ' SERIALISATION METHODS

    Public Sub DeSerialise()
        On Error GoTo blewit
        Dim InTrans As Boolean
        Dim strSQL As String
        Dim cn As ADODB.Connection
        ' There is no WHERE clause, so every company row has its licence columns cleared and is
        ' stamped. The timestamp uses day, abbreviated month, four-digit year and 24-hour time.
        ' Single quotes in the workstation name are doubled so the name stays inside its SQL
        ' string literal.
        strSQL = "UPDATE company SET " & vbNewLine &
                 " hash = NULL , licences = NULL, std_licenses = NULL, " &
                 "pr1_licenses = NULL, web_licenses = NULL, " & vbNewLine &
                 "deserialialised_at = '" & VB6.Format(Now, "dd-mmm-yyyy hh:mm:ss") & "'," & vbNewLine &
                 "deserialialised_ws = '" & Replace(GetWorkstationName(), "'", "''") & "'"
        cn = GData.Connection
        ' InTrans records whether a transaction is open, so the handler rolls back only after
        ' BeginTrans has succeeded.
        cn.BeginTrans()
        InTrans = True
		'Now do the update proper
		cn.Execute(strSQL)
		cn.CommitTrans()
		InTrans = False
		cn = Nothing
		Exit Sub
' The error is saved with PushError before the rollback, so the rollback cannot overwrite Err.
' PopError then raises it to the caller and clears it.
blewit: 
		PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
		If InTrans Then 
			GData.Connection.RollbackTrans()
			InTrans = False
		End If
		PopError(CError.RaiseActions.eRaiseAndClear)
	End Sub
	
    ''' <summary>
    ''' When IsBICore or the second edition check is true, the key goes to the oth3_licenses entry
    ''' of SOURCE.DAT in the user data folder, which is created first. The method then returns
    ''' without touching the database, and "NULL" in any letter case is written as an empty string.
    ''' </summary>
    Public Sub SetInstallKey(ByRef iFlag As String, Optional ByVal InstallKeySuffix As String = "")
        On Error GoTo blewit
        Dim InTrans As Boolean
        Dim strSQL As String
        Dim cn As ADODB.Connection

        If IsBICore() Then
            If UCase(iFlag) = "NULL" Then
                iFlag = ""
            End If
            CreateFolderRecursive(GIntegrator.GetUserFileDataArea, True)
            SaveINISetting("MAIN", "oth3_licenses", iFlag, GIntegrator.GetUserFileDataArea & "SOURCE.DAT")
            Return
        ElseIf IsAllarixBI() Then 
            If UCase(iFlag) = "NULL" Then
                iFlag = ""
            End If
            ' In this branch the folder depends on InstallKeySuffix, unlike the branch above.
            CreateFolderRecursive(GetUserFileDataArea(InstallKeySuffix), True)
            SaveINISetting("MAIN", "oth3_licenses", iFlag, GetUserFileDataArea(InstallKeySuffix) & "SOURCE.DAT")
            Return
        End If

        strSQL = "UPDATE company SET " & vbNewLine &
                 " oth3_licenses = ?"
        cn = GData.Connection
        Dim cmd As New ADODB.Command
        Dim varFlag As Object
        ' For the database path, "NULL" in any letter case stores a database null instead of the
        ' text.
        If UCase(iFlag) = "NULL" Then
            varFlag = DBNull.Value
        Else
            varFlag = iFlag
        End If
        cmd.ActiveConnection = cn
        cmd.CommandText = strSQL
        cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
        ' The size is at least 1, so an empty flag gets size 1, while a six-character flag gets 6.
        cmd.Parameters.Append(cmd.CreateParameter("oth3_licenses", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(iFlag), 1), varFlag))
        cn.BeginTrans()
        InTrans = True
		'Now do the update proper
		cmd.Execute()
		' The command is released before the commit. As in DeSerialise, the update covers every
		' company row.
		cmd = Nothing
		cn.CommitTrans()
		InTrans = False
		cn = Nothing
		Exit Sub
' Same rollback and re-raise sequence as in DeSerialise.
blewit: 
		PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
		If InTrans Then 
			GData.Connection.RollbackTrans()
			InTrans = False
		End If
		PopError(CError.RaiseActions.eRaiseAndClear)
	End Sub
End Class
