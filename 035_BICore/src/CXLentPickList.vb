' Presents a fixed four-row list (Server, Catalog, UserID, Password) as a browsable node for an
' explorer-style tree. Refresh builds the list in memory, and the navigation and identity members
' all read that recordset, so Refresh must run before them. Children lazily creates a single
' CXLentPickEntry child and hands it the parent connection's server, catalog, user and password,
' with any auto-connection placeholder tokens replaced by GSesh values. UserAdd prompts for a name
' and adds it through that child. Paste wraps a clone in a transaction on GData.Connection and
' rolls it back on failure.
Option Strict Off
Option Explicit On

Imports ADODB
Imports PLLIB
Imports Microsoft.VisualBasic.Compatibility

Friend Class CXLentPickList
	Implements IBrowsable
	Implements IAddChildren
	Implements IEditable
	Implements IDisplay
	Implements ISignalUI
	
	''' <summary>
	''' In-memory recordset built by Refresh; it stays Nothing until then, so BOF, EOF, ID, Name,
	''' NoData and the Move methods fail if called earlier.
	''' </summary>
	Private rstData As ADODB.Recordset
	
	''' <summary>
	''' Parent node, assigned through IBrowsable.Parent; Children reads its RawData and catalog, and
	''' SSeek uses its Level.
	''' </summary>
	Private moParent As IBrowsable
	''' <summary>
	''' Cached child collection; Children creates it on first access and then reuses it.
	''' </summary>
	Private moChildren As IBrowsable
	
	''' <summary>
	''' Depth in the tree, set by SSeek to the parent's level plus one, or 0 with no parent.
	''' </summary>
	Private mlngExplorerLevel As Integer
	
	Private moMessageBoard As Object
	
	Public RootTypeName As String
	Public RootTypeKey As String
	Public ChildrenBrowseClassID As String
	Public INIFile As String
	Public INIFileEdit As Boolean
	
	Private Sub Class_Terminate()
		'---------------------------------------------------
		'tidy up on terminate
		'---------------------------------------------------
		On Error Resume Next
		If Not rstData Is Nothing Then
			If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
				rstData.Close()
			End If
		End If
		rstData = Nothing
	End Sub
	
	Private Function IAddChildren_UserAdd() As Object Implements IAddChildren.UserAdd
		'Add a new child object via user interaction
		
		'new one by name
		Dim objReturn As IBrowsable
		Dim vntRet As Object
		Dim objNew As CXLentPickEntry
		
		'UPGRADE_NOTE: Object objReturn may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		objReturn = Nothing
		
		' The returned value is either an array of picked names or a non-array when nothing is
		' chosen; only the first element of an array is used below.
		vntRet = UserSelectMultiple(objReturn, False, 3, GLOB.AXLentAdmin.GetLabel("PROMPT_NAME_PICK_ENTRY", Nothing), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
		
		If IsArray(vntRet) Then
			vntRet = vntRet(LBound(vntRet))
		Else
			' A non-array result becomes an empty string, so the length test below sends it to the
			' False branch.
			vntRet = ""
		End If
		
		If Len(vntRet) > 0 Then
			
			' Going through Children ensures the child collection exists and already has its
			' connection values before AddNew runs.
			objNew = XCast.CastXPickEntry(CType(Me, IBrowsable).Children)
			' The result is whatever the child's AddNew returns; for an empty name the method
			' returns False instead.
			IAddChildren_UserAdd = objNew.AddNew(vntRet)
			
		Else
			
			IAddChildren_UserAdd = False
			
		End If
		
	End Function
	
	Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
		Get
			IBrowsable_BOF = rstData.BOF
		End Get
	End Property
	
	Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
		Get
			If moChildren Is Nothing Then
				' The child is created only once, so its PickListString reflects the parent values
				' at first access; later changes to the parent's fields are not picked up.
				moChildren = XCast.XNewObject("CXLentPickEntry")
				' The four elements follow the same order as the ids 0 to 3 that Refresh assigns.
				' Each value has its matching placeholder token replaced by GSesh. For example, a
				' Server field of "@AUTO_CONN_SERVER@" becomes the GSesh value for that token.
				' This requires Parent to be set and its RawData to be on the current row.
				XCast.CastToRealType(moChildren).PickListString = New Object() {Replace(CType(Me, IBrowsable).Parent.RawData.Fields("Server").Value, "@AUTO_CONN_SERVER@", GSesh("@AUTO_CONN_SERVER@")), Replace(XCast.CastXCon(CType(Me, IBrowsable).Parent).Catalog, "@AUTO_CONN_CATALOG@", GSesh("@AUTO_CONN_CATALOG@")), Replace(CType(Me, IBrowsable).Parent.RawData.Fields("UID").Value, "@AUTO_CONN_USER@", GSesh("@AUTO_CONN_USER@")), Replace(CType(Me, IBrowsable).Parent.RawData.Fields("PWD").Value, "@AUTO_CONN_PASSWORD@", GSesh("@AUTO_CONN_PASSWORD@"))}
			End If
			' Parent is reassigned on every access, so the child always points back to this
			' instance.
			moChildren.Parent = Me
			IBrowsable_Children = moChildren
		End Get
	End Property
	
	Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
		Get
			
		End Get
	End Property
	
	Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
		Get
			IBrowsable_EOF = rstData.EOF
		End Get
	End Property
	
	Private ReadOnly Property IBrowsable_ID() As Integer Implements IBrowsable.ID
		Get
			' ADO looks up field names without regard to case, so "ID" and "Name" match the "id"
			' and "name" columns that Refresh appends.
			IBrowsable_ID = rstData.Fields("ID").Value
		End Get
	End Property
	
	Private Property IBrowsable_Level() As Integer Implements IBrowsable.Level
		Get
			IBrowsable_Level = mlngExplorerLevel
		End Get
		Set(ByVal value As Integer)
			mlngExplorerLevel = Value
		End Set
	End Property
	
	Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
		Get
			IBrowsable_Name = rstData.Fields("Name").Value
		End Get
	End Property
	
	Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
		Get
			' Both flags are true together only when the recordset has no rows.
			IBrowsable_NoData = rstData.EOF And rstData.BOF
		End Get
	End Property
	
	Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
		Get
			IBrowsable_Parent = moParent
		End Get
		Set(ByVal Value As IBrowsable)
			moParent = Value
		End Set
	End Property
	
	Private ReadOnly Property IBrowsable_RawData() As ADOR.Recordset Implements IBrowsable.RawData
		Get
			'Get the rs with the data in it...
			IBrowsable_RawData = rstData
		End Get
	End Property
	
	Private ReadOnly Property IBrowsable_TypeKEY() As String Implements IBrowsable.TypeKEY
		Get
			' This key also selects the small icon through TryGetIcon.
			IBrowsable_TypeKEY = "PickList"
		End Get
	End Property
	
	Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
		Get
			IBrowsable_TypeName = "Connection Pick List"
		End Get
	End Property
	
	Private ReadOnly Property ICustomMethods_ToolbarPic(ByVal Key As String) As System.Drawing.Image
		Get
			' Loads an icon resource whose identifier is the toolbar key.
			ICustomMethods_ToolbarPic = VB6.LoadResPicture(Key, VB6.LoadResConstants.ResIcon)
		End Get
	End Property
	
	Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean
		Get
			ICustomMethods_UsesToolbar = True
		End Get
	End Property
	
	Private ReadOnly Property IDisplay_LargeIcon() As stdole.StdPicture Implements IDisplay.LargeIcon
		Get
			
		End Get
	End Property
	
	Private ReadOnly Property IDisplay_Preview() As stdole.StdPicture Implements IDisplay.Preview
		Get
			
		End Get
	End Property
	
	Private ReadOnly Property IDisplay_SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
		Get
			'Use Default icon for browse type
			IDisplay_SmallIcon = TryGetIcon(CType(Me, IBrowsable).TypeKEY)
		End Get
	End Property
	
	Private ReadOnly Property IEditable_EditFields() As Collection Implements IEditable.EditFields
		Get
			IEditable_EditFields = New Collection
			With IEditable_EditFields
				' Exposes a single editable field, the picklist name.
				.Add(FieldFactory("name", "Picklist Name", 200, 100, enumEditMethod.enEdit, False, Nothing, Nothing, ""))
			End With
		End Get
	End Property
	
	Private moUI As Object
	Public Property UI() As Object Implements ISignalUI.UI
		Get
			'Provides access to public parts of the Cxxxx
			UI = moUI
		End Get
		Set(ByVal Value As Object)
			moUI = Value
		End Set
	End Property
	
	Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
		
		rstData.MoveFirst()
		
	End Sub
	
	Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
		
		rstData.MoveLast()
		
	End Sub
	
	Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
		
		rstData.MoveNext()
		
	End Sub
	
	Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
		
	End Sub
	
	Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
		If Not rstData Is Nothing Then
			If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
				' Closing the existing recordset first lets Refresh be called repeatedly without
				' leaking an open recordset.
				rstData.Close()
			End If
		End If
		'UPGRADE_NOTE: Object rstData may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
		rstData = New ADODB.Recordset
		With rstData
			' The recordset has no connection; its fields are defined here and its rows are added
			' locally.
			.Fields.Append("id", ADODB.DataTypeEnum.adInteger)
			.Fields.Append("name", ADODB.DataTypeEnum.adVarChar, 100)
			.Open()
			' The ids run from 0 to 3 in the same order as the PickListString values that Children
			' builds.
			.AddNew(New Object(){"id", "name"}, New Object(){0, "Server"})
			.AddNew(New Object(){"id", "name"}, New Object(){1, "Catalog"})
			.AddNew(New Object(){"id", "name"}, New Object(){2, "UserID"})
			.AddNew(New Object(){"id", "name"}, New Object(){3, "Password"})
			' The four added rows are committed in one batch; MoveFirst then leaves the cursor on
			' the Server row (id 0).
			.UpdateBatch(ADODB.AffectEnum.adAffectAll)
			.MoveFirst()
		End With
		
		
	End Sub
	
	Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
		'Overridden to allow for numeric / text etc
		If Not moParent Is Nothing Then
			' The level is recomputed on every seek, so a node that has been moved picks up its
			' new depth.
			CType(Me, IBrowsable).Level = CType(moParent, IBrowsable).Level + 1
		Else
			CType(Me, IBrowsable).Level = 0
		End If
		' Any filter is cleared so that Find searches every row.
		rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
		rstData.MoveFirst()
		' Find scans forward from the first row. After Refresh, SSeek(2) stops on UserID and
		' returns True, while SSeek(7) runs to EOF and returns False.
		rstData.Find(" ID = " & CStr(ID))
		IBrowsable_SSeek = Not rstData.EOF
	End Function
	
	Private Sub IDeletable_Delete()
		rstData.Delete()
	End Sub
	
	Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update
		'Mostly the update will be done through the "raw data"
		
	End Sub
	
	Private Function IPasteInto_Paste(ByRef CopyInstructs As CCopyInstructions) As Object
		'Paste a child object in keeping with definitions; children should not
		'modify CopyInstructs
		
		Dim fPassedAutoTrans As Boolean
		
		On Error GoTo errHandler
		
		GData.Connection.BeginTrans()
		' The flag is set only after BeginTrans succeeds, so the handler rolls back only a
		' transaction that was actually opened.
		fPassedAutoTrans = True
		IPasteInto_Paste = XCast.XCloneObject(CopyInstructs, Me, "", False)
		GData.Connection.CommitTrans()
		fPassedAutoTrans = False
		Exit Function
		
errHandler: 
		' The error is saved before the rollback so that the rollback cannot overwrite Err;
		' PopError then raises it again for the caller.
		PushError(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext))
		If fPassedAutoTrans Then
			GData.Connection.RollbackTrans()
		End If
		PopError(CError.RaiseActions.eRaiseAndClear)
		
	End Function
	
	Private Function IPasteInto_CanPasteThis(ByRef CopyInstructs As CCopyInstructions) As Boolean
		'Should the child be allowed here (by object type)?
		IPasteInto_CanPasteThis = TypeOf CopyInstructs.ObjectClone Is CXLentGroup
	End Function
End Class
