' Presents a fixed two-row list of child categories as a browsable node. Refresh builds an
' in-memory ADO recordset with rows 1 and 2, each holding an id, a display name and a child type
' key. The recordset's current row drives ID, Name, Children, Description and UserAdd. Refresh
' must run before any member that touches rstData, and Parent should be set first so Level can be
' derived from it. Children builds its two generic child lists once per instance and then returns
' the one that matches the current row.
Imports ADOR
Imports VB = Microsoft.VisualBasic
Imports PLLIB
Imports stdole
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class PLRoleChild
  Implements IBrowsable
  Implements IEditable
  Implements IAddChildren
  Implements IDisplay
  Implements IDescribeMyChildren
  Implements ISignalUI


  ''' <summary>
  ''' Disconnected recordset built by Refresh. Its current row is what this node currently stands
  ''' for, and it stays Nothing until Refresh runs.
  ''' </summary>
  Private rstData As ADOR.Recordset

  ''' <summary>
  ''' Assigned by the caller through Parent, and read by Refresh to derive Level.
  ''' </summary>
  Private moParent As IBrowsable
  ''' <summary>
  ''' Stays Nothing until Children first runs; that Nothing check is what gates building the child
  ''' lists.
  ''' </summary>
  Private moChildren As IBrowsable

  Private mlngExplorerLevel As Integer
  Private mlngSeekPointer As Integer

  ''' <summary>
  ''' On Error Resume Next makes teardown ignore any failure. Close is called only on an open
  ''' recordset, and then the reference is dropped.
  ''' </summary>
  Private Sub Class_Terminate_Renamed()
    '* Destruct this object.

    '* Housekeeping:
    On Error Resume Next

    '* Release the Recordset
    If Not (rstData Is Nothing) Then
      If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then rstData.Close()
    End If
    rstData = Nothing
  End Sub

  ''' <summary>
  ''' Only a row with a non-empty child_type_key is handed to GenericAddChildren_UserAdd, with this
  ''' node as parent and the key passed for both arguments. Both rows built by Refresh carry a key,
  ''' so after Refresh the call happens on either row.
  ''' </summary>
  Private Function IAddChildren_UserAdd() As Object Implements IAddChildren.UserAdd

    Dim hParm As IBrowsable

    If Me.RawData.Fields("child_type_key").Value > "" Then
      hParm = Me
      IAddChildren_UserAdd = GenericAddChildren_UserAdd(hParm, Me.RawData.Fields("child_type_key").Value, Me.RawData.Fields("child_type_key").Value)
    Else
      IAddChildren_UserAdd = Nothing
    End If

  End Function

  Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
    Get
      Return rstData.BOF
    End Get
  End Property

  ''' <summary>
  ''' Static locals in an instance member keep their values per instance, so both child lists are
  ''' built on the first call and reused afterwards.
  ''' </summary>
  Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
    Get
      Dim hChildType As PLGenericChild
      Static oPLFCE As Object
      Static oPLOCE As Object

      If moChildren Is Nothing Then
        '* Create Type Child
        oPLFCE = New PLGenericChild
        hChildType = oPLFCE
        hChildType.ParentLinkField = GetGenericParentKeyField("FCE", "PLRoleChild")
        hChildType.GenericInstantiate("FCE", "FCE", "FCE", "", "", "")

        '* Create Type Child
        oPLOCE = New PLGenericChild
        hChildType = oPLOCE
        hChildType.ParentLinkField = GetGenericParentKeyField("OCE", "PLRoleChild")
        hChildType.GenericInstantiate("OCE", "OCE", "OCE", "", "", "")


      End If

      ' ADO field lookup ignores case, so ID finds the id column appended in Refresh. For example,
      ' with the cursor on row 2 the OCE list is returned, with its Parent set to this node. An ID
      ' other than 1 or 2 leaves moChildren as it was.
      Select Case Me.RawData.Fields("ID").Value
        Case 1
          moChildren = oPLFCE
        Case 2
          moChildren = oPLOCE
      End Select


      moChildren.Parent = Me
      IBrowsable_Children = moChildren
    End Get
  End Property

  Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
    Get

      Return Nothing

    End Get
  End Property

  Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
    Get
      Return rstData.EOF
    End Get
  End Property

  Private ReadOnly Property ID() As Integer Implements IBrowsable.ID
    Get
      Return rstData.Fields("ID").Value
    End Get
  End Property

  Private Property Level() As Integer Implements IBrowsable.Level
    Get
      Return mlngExplorerLevel
    End Get
    Set(ByVal Value As Integer)
      mlngExplorerLevel = Value
    End Set
  End Property

  Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
    Get
      Return rstData.Fields("Name").Value
    End Get
  End Property

  Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
    Get
      ' Both flags are true together only when the recordset has no rows.
      Return rstData.EOF And rstData.BOF
    End Get
  End Property

  Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
    Get
      Return moParent
    End Get
    Set(ByVal Value As IBrowsable)
      moParent = Value
    End Set
  End Property

  Private ReadOnly Property RawData() As Recordset Implements IBrowsable.RawData
    Get
      Return rstData
    End Get
  End Property

  Private ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
    Get
      Return "PLRoleChild"
    End Get
  End Property

  Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
    Get
      Return "PLRoleChild"
    End Get
  End Property

  Private Property IDescribeMyChildren_Description() As String Implements IDescribeMyChildren.Description
    Get
      Select Case Me.ID
        Case 1
          IDescribeMyChildren_Description = "FCE"
        Case 2
          IDescribeMyChildren_Description = "OCE"
      End Select
    End Get
    Set(ByVal Value As String)

    End Set
  End Property

  Private ReadOnly Property IDisplay_LargeIcon() As StdPicture Implements IDisplay.LargeIcon
    Get
    End Get
  End Property

  Private ReadOnly Property IDisplay_Preview() As StdPicture Implements IDisplay.Preview
    Get
    End Get
  End Property

  Private ReadOnly Property IDisplay_SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
    Get
      Return TryGetIcon(Me.TypeKEY)
    End Get
  End Property

  Private ReadOnly Property IEditable_EditFields() As Collection Implements IEditable.EditFields
    Get
      Dim sCol As New Collection

      sCol.Add(FieldFactory("name", "Name", 200, 100, 6))

      Return sCol
    End Get
  End Property

  Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
    Get
      Return gobjUIConsole
    End Get
    Set(ByVal Value As Object)
      gobjUIConsole = Value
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

  ''' <summary>
  ''' Level is one deeper than the parent, so a parent at level 2 gives 3. A node with no parent
  ''' gets 0.
  ''' </summary>
  Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
    '* Precondition:  Parent Type and Parent Key properties must be set before this method is called.

    If Not (moParent Is Nothing) Then
      Me.Level = moParent.Level + 1
    Else
      Me.Level = 0
    End If

    '* Housekeeping:
    '* Release the Recordset
    If Not (rstData Is Nothing) Then
      ' Closing any earlier recordset before replacing it lets Refresh be called more than once.
      If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then rstData.Close()
    End If
    '* Instantiate the recordset
    rstData = New Recordset
    With rstData
      '* Append Fields

      .Fields.Append("id", ADOR.DataTypeEnum.adInteger)
      .Fields.Append("name", ADOR.DataTypeEnum.adVarChar, 100)
      .Fields.Append("child_type_key", ADOR.DataTypeEnum.adVarChar, 100)
      .Open()   '* Open the Recordset

      '* Add items to the recordset

      .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {1, "Function Control Entries (FCEs)", "FCE"})
      .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {2, "Object Control Entries (OCEs)", "OCE"})

      ' UpdateBatch commits the added rows locally, and MoveFirst puts the cursor on row 1 so that
      ' ID and Name are valid straight after Refresh.
      .UpdateBatch(ADOR.AffectEnum.adAffectAll)
      .MoveFirst()

    End With
  End Sub

  ''' <summary>
  ''' Clears any filter and rewinds first, because Find searches only forward from the current row.
  ''' SSeek(2) lands on row 2 and returns True. SSeek(5) runs past the end, sets EOF and returns
  ''' False.
  ''' </summary>
  Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
    '* Housekeeping
    rstData.Filter = ADOR.FilterGroupEnum.adFilterNone
    rstData.MoveFirst()

    '* Procedure
    rstData.Find(" ID = " & ID)

    Return Not rstData.EOF

  End Function

  Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update
  End Sub
End Class
