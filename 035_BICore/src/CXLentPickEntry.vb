''' <summary>
''' Turns a pick-list definition string into an in-memory ADO recordset of entries, each with an id,
''' an alias ("name") and an actual value ("source"). Other code can then browse, edit, add and
''' delete those entries through the library's browse, edit and delete interfaces. The recordset
''' slot rstData and the definition mstrPickList are both indexed by Parent.ID, so Parent must be
''' set before Refresh, and Refresh must run before any move, seek or property read. Each change
''' ends in SyncBuffer, which rebuilds the definition string from the rows and pushes it to the
''' parent's parent as its "catalog" field.
''' </summary>
Class CXLentPickEntry
	Implements PLLIB.IBrowsable
	Implements PLLIB.IEditable
	Implements PLLIB.IDeletable
	Implements PLLIB.IDisplay
	''' <summary>
	''' One recordset slot per parent ID; Class_Initialize sizes it 0 to 3, so only Parent.ID values
	''' 0 to 3 index a slot.
	''' </summary>
	Private rstData() As ADODB.Recordset
	Private moParent As PLLIB.IBrowsable
	Private mlngExplorerLevel As Integer
	
	''' <summary>
	''' Refresh reads and SyncBuffer writes mstrPickList(Parent.ID), so the value held here is used
	''' at the same parent-ID index as rstData.
	''' </summary>
	Public Property PickListString
		Get 
			PickListString = mstrPickList
		End Get
		Set
			mstrPickList = value
		End Set
	End Property
	
	Private mstrPickList
	''' <summary>
	''' Id given to the next row AddNew creates; Refresh sets it to the number of entries loaded.
	''' </summary>
	Private mlngNextID As Integer
	
	
	Private Sub Class_Initialize() 
		ReDim rstData(3)
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize()
	End Sub
	
	Private Sub Class_Terminate() 
           
           ' Errors are ignored so that a missing parent or an unopened recordset does not stop
           ' cleanup.
           On Error Resume Next
		If Not rstData(Parent.ID) Is Nothing Then
			If rstData(Parent.ID).State = ADODB.ObjectStateEnum.adStateOpen Then rstData(Parent.ID).Close()
		End If				
		rstData(Parent.ID) = Nothing
	End Sub
	
	Private Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
           
		rstData(Parent.ID).MoveFirst()
	End Sub
	
	Private Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
           
		rstData(Parent.ID).MoveLast()
	End Sub
	
	Private Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext
           
		rstData(Parent.ID).MoveNext()
	End Sub
	
	Private Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
           
	End Sub
	
	
	Private Sub Refresh() Implements PLLIB.IBrowsable.Refresh
           
		Dim i As String
		Dim v_Answers As Object
		Dim v_Buffer As Object
		Dim v_Next As Integer
		Dim v_IDs(,) As Object = New Object(-1, -1) {}
		If Not moParent Is Nothing Then
			' The explorer depth is one below the parent, or 0 at the root.
			Me.Level = moParent.Level + 1
		Else
			Me.Level = 0
		End If
		If Not rstData(Parent.ID) Is Nothing Then
			If rstData(Parent.ID).State = ADODB.ObjectStateEnum.adStateOpen Then
				rstData(Parent.ID).Close()
			End If
		End If
		
		' Plain, M and A variants share one format. For "PICKLIST=Colors;R::Red;G::Green" the
		' split gives three parts: part 0 is the header, and each later part is split at "::" into
		' name and source. This yields rows (id 0, R, Red) and (id 1, G, Green), and mlngNextID
		' ends at 2.
		If mstrPickList(Parent.ID) Like "PICKLIST=*" Or mstrPickList(Parent.ID) Like "PICKLISTM=*" Or mstrPickList(Parent.ID) Like "PICKLISTA=*" Then
			
			v_Buffer = Split(mstrPickList(Parent.ID), ";")
			v_Answers = Split(v_Buffer(LBound(v_Buffer)), "=")
			v_Answers = v_Answers(UBound(v_Answers))
			' There is one column per entry after the header, so the second bound is
			' UBound(v_Buffer) - 1.
			ReDim v_IDs(3, UBound(v_Buffer) - 1)
			
			For v_Next = LBound(v_Buffer) + 1 To UBound(v_Buffer)
				v_IDs(1, v_Next - 1) = Left(v_Buffer(v_Next), InStr(v_Buffer(v_Next), "::") - 1)
				v_IDs(2, v_Next - 1) = v_Next - 1
				v_IDs(3, v_Next - 1) = Mid(v_Buffer(v_Next), InStr(v_Buffer(v_Next), "::") + 2)
			Next v_Next
			mlngNextID = v_Next - 1
			
		ElseIf mstrPickList(Parent.ID) Like "PICKLISTMDSN=*" Or mstrPickList(Parent.ID) Like "PICKLISTDSN=*" Then 
			
			v_Answers = Split(mstrPickList(Parent.ID), "=")
			v_Answers = v_Answers(UBound(v_Answers))
			' Blank and wildcard filters are all normalised to "All" before the DSN list is
			' requested.
			If IsIn(New Object() {"", "*", "%", "All", "ALL"}, v_Answers) Then
				v_Answers = "All"
			Else
				v_Answers = v_Answers
			End If
			v_Buffer = GetDSNList(v_Answers)
			v_Buffer = Array2DTo1D(v_Buffer, 2)
			' Each flattened DSN value becomes both name and source, and its array index becomes
			' the id.
			ReDim v_IDs(3, UBound(v_Buffer))
			
			For v_Next = LBound(v_Buffer) To UBound(v_Buffer)
				v_IDs(1, v_Next) = v_Buffer(v_Next)
				v_IDs(2, v_Next) = v_Next
				v_IDs(3, v_Next) = v_Buffer(v_Next)
			Next v_Next
			mlngNextID = v_Next - 1
			
		ElseIf mstrPickList(Parent.ID) Like "PICKLISTCACHE=*" Or mstrPickList(Parent.ID) Like "PICKLISTMCACHE=*" Or mstrPickList(Parent.ID) Like "PICKLISTACACHE=*" Then 
			
			v_Answers = Split(mstrPickList(Parent.ID), "=")
			v_Answers = v_Answers(UBound(v_Answers))
			If IsIn(New Object() {"", "*", "%", "All", "ALL"}, v_Answers) Then
				v_Answers = "All"
			Else
				v_Answers = v_Answers
			End If
			v_Buffer = GetCacheDBList()
			' Only row 1 of each returned column is used; it serves as both name and source.
			ReDim v_IDs(3, UBound(v_Buffer, 2))
			For v_Next = LBound(v_Buffer, 2) To UBound(v_Buffer, 2)
				v_IDs(1, v_Next) = v_Buffer(1, v_Next)
				v_IDs(2, v_Next) = v_Next
				v_IDs(3, v_Next) = v_Buffer(1, v_Next)
			Next v_Next
			mlngNextID = v_Next - 1
			
		End If
		
		' The recordset is built in memory with no connection, with the three columns that
		' SyncBuffer and EditFields rely on.
		rstData(Parent.ID) = New ADODB.Recordset
		With rstData(Parent.ID)
			.Fields.Append("id", ADODB.DataTypeEnum.adInteger)
			.Fields.Append("name", ADODB.DataTypeEnum.adVarChar, 100)
			.Fields.Append("source", ADODB.DataTypeEnum.adVarChar, 100)
			.Open()
			' v_Buffer is an array only when one of the prefixes matched; otherwise the recordset
			' is left open and empty.
			If IsArray(v_Buffer) Then
				For v_Next = 0 To UBound(v_IDs, 2)
					.AddNew(New Object(){"id", "name", "source"}, New Object(){v_IDs(2, v_Next), v_IDs(1, v_Next), v_IDs(3, v_Next)})
				Next 
				.UpdateBatch()
				.MoveFirst()
			End If
		End With
	End Sub
	Private Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
           
		rstData(Parent.ID).Filter = ADODB.FilterGroupEnum.adFilterNone
		' Find searches from the current row, so the cursor moves to the first row and the whole
		' set is searched; success is anything other than falling off the end.
		rstData(Parent.ID).MoveFirst()
		rstData(Parent.ID).Find(" ID = " & ID, 0, ADODB.SearchDirectionEnum.adSearchForward)
		SSeek = Not rstData(Parent.ID).EOF
	End Function
	
	Private Sub Delete() Implements PLLIB.IDeletable.Delete
           
		DeleteIBrowsableAndChildren(DirectCast(Me, PLLIB.IBrowsable), Nothing)
		SyncBuffer()
	End Sub
	
	Private Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
           
		' After the generic update is applied to the current row, the change is written back to
		' the definition string.
		msub_IEditable_Update(Fields, DirectCast(Me, PLLIB.IBrowsable), False, True, "", Nothing, True)
		SyncBuffer()
	End Sub
	
	Public Function AddNew(ByVal Name As String) As Integer
           
		With RawData
			' A new entry starts with a placeholder source. Its id is read back before the batch
			' update, and only then is the counter advanced. With two loaded entries, the new row
			' gets id 2 and mlngNextID becomes 3.
			.AddNew(New Object(){"id", "Name", "Source"}, New Object(){mlngNextID, Name, "[Enter Value Here]"})
			AddNew = .Fields("id").Value
			.UpdateBatch(ADOR.AffectEnum.adAffectAll)
		End With
		SyncBuffer()
		mlngNextID = mlngNextID + 1
	End Function
	
	Private Sub SyncBuffer() 
           
		Dim v_rst As ADODB.Recordset
		Dim v_n As Object
		Dim v_Data As String
		Dim v_Field As PLLIB.Cfield
		Dim v_Fields As Collection
		' A clone is walked so that the browsing cursor on the shared recordset does not move.
		With rstData(Parent.ID).Clone(ADODB.LockTypeEnum.adLockUnspecified)
			' The string is always rebuilt in plain PICKLIST form with the parent's name as
			' header, so DSN and cache lists are written back as fixed entries.
			v_Data = "PICKLIST=" & Parent.Name & ";"
			Do While Not .EOF
				v_Data = v_Data & .Fields("name").Value & "::" & .Fields("source").Value & ";"
				.MoveNext()
			Loop 
			' The trailing ";" is dropped. Rows R/Red and G/Green under "Colors" give
			' "PICKLIST=Colors;R::Red;G::Green", and an empty set gives "PICKLIST=Colors".
			v_Data = Mid(v_Data, 1, Len(v_Data) - 1)
			System.Diagnostics.Debug.Print(v_Data)
			mstrPickList(Parent.ID) = v_Data
		End With
		v_Field = FieldFactory("catalog", "catalog", 200, 1000, PLLIB.enumEditMethod.eManualText, False, Nothing, Nothing, "")
		v_Fields = New Collection
		v_Field.Value = v_Data
		v_Fields.Add(v_Field)
		' The rebuilt string is stored on the grandparent as its "catalog" field through that
		' object's own Update.
		XCast.CastXCon(Parent.Parent).Update(v_Fields)
		XCast.CastXPickList(Parent).UI.ZOrder(1)
	End Sub
	
	Function UserSelection()
           
		Dim v_Selection As Object
		' Opens a multi-select lookup over this object's entries, displaying the Name column, and
		' returns whatever the dialog yields.
		v_Selection = UserSelectMultiple(DirectCast(Me, PLLIB.IBrowsable), True, enumSelectMode.eSelectMultiple, "Select", Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
		UserSelection = v_Selection
	End Function
	
	Private ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF
		Get
               
			BOF = rstData(Parent.ID).BOF
		End Get
	End Property
	
	Private ReadOnly Property Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
		Get
			
			Children = Nothing
		End Get
	End Property
	
	Private ReadOnly Property Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
		Get
               
		End Get
	End Property
	
	Private ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
		Get
               
			EOF = rstData(Parent.ID).EOF
		End Get
	End Property
	
	Private ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
		Get
               
			' ADO field lookup ignores case, so "ID" reads the "id" column that Refresh created.
			ID = rstData(Parent.ID).Fields("ID").Value
		End Get
	End Property
	
	Private Property Level() As Integer Implements PLLIB.IBrowsable.Level
		Get
               
			Level = mlngExplorerLevel
		End Get
		Set
               
			mlngExplorerLevel = value
		End Set
	End Property
	
	Private ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
		Get
               
			Name = rstData(Parent.ID).Fields("Name").Value
		End Get
	End Property
	
	Private ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
		Get
               
			' BOF and EOF are both true only when the recordset has no rows.
			NoData = rstData(Parent.ID).EOF And rstData(Parent.ID).BOF
		End Get
	End Property
	
	Private Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
		Get
               
			Parent = moParent
		End Get
		Set
               
			moParent = value
		End Set
	End Property
	
	Private ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
		Get
               
			RawData = rstData(Parent.ID)
		End Get
	End Property
	
	Private ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
		Get
               
			TypeKEY = "PicklistEntry"
		End Get
	End Property
	
	Private ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
		Get
               
			' The display name comes from the admin label table rather than being fixed in code.
			TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_PICKLIST_ENTRY", Nothing)
		End Get
	End Property
	
	Private ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
		Get
               
		End Get
	End Property
	
	Private ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
		Get
               
		End Get
	End Property
	
	Private ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
		Get
               
			' The icon is looked up by the same key that TypeKEY returns, "PicklistEntry".
			SmallIcon = TryGetIcon(DirectCast(Me, PLLIB.IBrowsable).TypeKEY)
		End Get
	End Property
	
	Private ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
		Get
               
			EditFields = New Collection
			
			With EditFields
				' The keys "name" and "source" match the recordset's column names, which lets the
				' generic update write each field to its column.
				.Add(FieldFactory("name", "Value Alias", 200, 100, PLLIB.enumEditMethod.eManualText, False, Nothing, Nothing, ""), "name")
				.Add(FieldFactory("source", "Actual Value", 200, 100, PLLIB.enumEditMethod.eManualText, False, Nothing, Nothing, ""), "source")
				
			End With
			
		End Get
	End Property
End Class
