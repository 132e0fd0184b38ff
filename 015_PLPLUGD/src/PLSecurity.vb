' Acts as a browsable security node whose rows are the categories beneath it, with each row mapped
' to its own generic child list. Refresh picks a security paradigm, from the parent's record when
' a parent exists and a feature check passes. From that paradigm it builds either a single logins
' row or six category rows in an in-memory ADO recordset. The current row then drives ID, TypeKEY,
' the icon, Description, UserAdd and which child list Children returns. Children builds all nine
' lists once per instance and afterwards only chooses among them by row ID.
Imports ADOR
Imports VB = Microsoft.VisualBasic
Imports PLLIB
Imports stdole
Imports Microsoft.VisualBasic.Compatibility
Partial Public Class PLSecurity
  Implements IBrowsable
  Implements IEditable
  Implements IAddChildren
  Implements IDisplay
  Implements ICustomMethods
  Implements IDescribeMyChildren
  Implements ISignalUI


  ''' <summary>
  ''' Disconnected recordset built by Refresh. Its current row is the category this node currently
  ''' stands for, and it stays Nothing until Refresh runs.
  ''' </summary>
  Private rstData As ADOR.Recordset

  Private moParent As IBrowsable
  ''' <summary>
  ''' Stays Nothing until Children first runs; that Nothing check gates building all nine child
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
  ''' node as parent and the key passed for both arguments. Every row Refresh adds has a key, so the
  ''' call happens on any row.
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
  ''' Static locals in an instance member keep their values per instance, so the nine lists are
  ''' created once on the first call and shared by later calls.
  ''' </summary>
  Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
    Get
      Dim hChildType As PLGenericChild
      Static oSecCol As Object
      Static oSecOCDP As Object
      Static oSecOCDR As Object
      Static oSecOCE As Object
      Static oSecFCDP As Object
      Static oSecFCDR As Object
      Static oSecFCE As Object
      Static oSecL As Object
      Static oSecLR As Object

      If moChildren Is Nothing Then
        '* Create Type Child
        oSecCol = New PLGenericChild
        hChildType = oSecCol
        ' The fifth argument is PLRoleChild, which matches the TypeKEY returned by the PLRoleChild
        ' class.
        hChildType.GenericInstantiate("Roles, PLRoleChild", "Role", "Role", "", "PLRoleChild", "")

        '* Create Type Child
        oSecOCDP = New PLGenericChild
        hChildType = oSecOCDP
        hChildType.GenericInstantiate("OCD_P", "OCD_P", "OCD_P", "", "", "")

        '* Create Type Child
        oSecOCDR = New PLGenericChild
        hChildType = oSecOCDR
        hChildType.GenericInstantiate("OCD_R", "OCD_R", "OCD_R", "", "", "")

        '* Create Type Child
        oSecOCE = New PLGenericChild
        hChildType = oSecOCE
        hChildType.GenericInstantiate("OCE", "OCE", "OCE", "", "", "")

        '* Create Type Child
        oSecFCDP = New PLGenericChild
        hChildType = oSecFCDP
        hChildType.GenericInstantiate("FCD_P", "FCD_P", "FCD_P", "", "", "")

        '* Create Type Child
        oSecFCDR = New PLGenericChild
        hChildType = oSecFCDR
        hChildType.GenericInstantiate("FCD_R", "FCD_R", "FCD_R", "", "", "")

        '* Create Type Child
        oSecFCE = New PLGenericChild
        hChildType = oSecFCE
        hChildType.GenericInstantiate("FCE", "FCE", "FCE", "", "", "")

        '* Create Type Child
        oSecL = New PLGenericChild
        hChildType = oSecL
        hChildType.GenericInstantiate("Logins", "Login", "Login", "", "", "")

        '* Create Type Child
        oSecLR = New PLGenericChild
        hChildType = oSecLR
        ' This call goes through the Object-typed static with five arguments, so it is bound at
        ' run time rather than through hChildType.
        oSecLR.GenericInstantiate("Logins, Roles and Assignment", "Login", "Login", "Role Assignment", "RoleAssignment")

      End If

      ' The row ID chooses the list, and the order differs from the order of creation. For
      ' example, ID 2 gives the combined login list and ID 3 gives the FCD_P list. An ID without a
      ' case leaves moChildren as it was.
      Select Case Me.RawData.Fields("ID").Value
        Case 1
          moChildren = oSecCol
        Case 2
          moChildren = oSecLR
        Case 3
          moChildren = oSecFCDP
        Case 4
          moChildren = oSecFCDR
        Case 5
          moChildren = oSecOCDP
        Case 6
          moChildren = oSecOCDR
        Case 7
          moChildren = oSecOCE
        Case 8
          moChildren = oSecFCE
        Case 9
          moChildren = oSecL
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
      ' Appends the current row's ID, so row 3 yields PLSecurity3 and SmallIcon can look up a
      ' separate icon for each category.
      Return "PLSecurity" & Me.ID
    End Get
  End Property

  Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
    Get
      Return "Security Manager"
    End Get
  End Property

  Private ReadOnly Property ICustomMethods_MethodCallList() As Object Implements ICustomMethods.MethodCallList
    Get
      Return Nothing
    End Get
  End Property

  Private ReadOnly Property ICustomMethods_MethodDescList() As Object Implements ICustomMethods.MethodDescList
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' The null-conditional skips ToBitmap when TryGetIcon finds no icon, and passes Nothing on to
  ''' the converter.
  ''' </summary>
  Private ReadOnly Property ICustomMethods_Item(Key As String) As StdPicture Implements ICustomMethods.Item
    Get
      Return CType(AxHostConverter.ImageToPictureDisp(TryGetIcon(Key)?.ToBitmap()), StdPicture)
    End Get
  End Property

  Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
    Get
      Return False
    End Get
  End Property

  ''' <summary>
  ''' Gives the singular label of the current row's child type. IDs 3 and 4 share FCD, and 5 and 6
  ''' share OCD. Assigned values are ignored.
  ''' </summary>
  Private Property IDescribeMyChildren_Description() As String Implements IDescribeMyChildren.Description
    Get
      Select Case Me.ID
        Case 1
          IDescribeMyChildren_Description = "Role"
        Case 2
          IDescribeMyChildren_Description = "Login"
        Case 3
          IDescribeMyChildren_Description = "FCD"
        Case 4
          IDescribeMyChildren_Description = "FCD"
        Case 5
          IDescribeMyChildren_Description = "OCD"
        Case 6
          IDescribeMyChildren_Description = "OCD"
        Case 7
          IDescribeMyChildren_Description = "OCE"
        Case 8
          IDescribeMyChildren_Description = "FCE"
        Case 9
          IDescribeMyChildren_Description = "Login"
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

  ''' <summary>
  ''' Name is the only field offered for editing.
  ''' </summary>
  Private ReadOnly Property IEditable_EditFields() As Collection Implements IEditable.EditFields
    Get
      Dim sCol As New Collection

      sCol.Add(FieldFactory("name", "Name", 200, 100, 6))

      Return sCol
    End Get
  End Property

  ''' <summary>
  ''' Reads and writes a shared global, so a value set through any instance is seen by every other
  ''' user of gobjUIConsole.
  ''' </summary>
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
  ''' Level is the parent's level plus one, or 0 when there is no parent. FSEC starts as advanced
  ''' security unless a parent exists and FeatureSupported(23) holds.
  ''' </summary>
  Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
    '* Precondition:  Parent Type and Parent Key properties must be set before this method is called.

    Dim FSEC As eSecurityModel

    If Not (moParent Is Nothing) Then
      Me.Level = moParent.Level + 1
      If FeatureSupported(23) Then
        ' MapNull turns a Null security_paradigm on the parent's current row into 0 before it is
        ' assigned to FSEC.
        FSEC = MapNull(moParent.RawData.Fields("security_paradigm").Value, 0)
      Else
        FSEC = eSecurityModel.eAdvancedSecurity
      End If
    Else
      Me.Level = 0
      FSEC = eSecurityModel.eAdvancedSecurity
    End If

    '* Housekeeping:
    '* Release the Recordset
    If Not (rstData Is Nothing) Then
      If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then rstData.Close()
    End If
    '* Instantiate the recordset
    rstData = New Recordset
    With rstData
      '* Append Fields

      .Fields.Append("id", ADOR.DataTypeEnum.adInteger)
      .Fields.Append("name", ADOR.DataTypeEnum.adVarChar, 100)
      .Fields.Append("child_type_key", ADOR.DataTypeEnum.adVarChar, 100)
      .Open    '* Open the Recordset

      '* Add items to the recordset

      If FSEC = eSecurityModel.eUserLevelSecurity Then
        '* This object is the Logins collection
        .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {2, "Logins", "Login"})
      Else
        ' Any paradigm other than user-level security, including the advanced default, gets these
        ' six rows. Under user-level security the only row is id 2, which Children maps to the
        ' same combined login list.
        .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {1, "Roles", "Role"})
        .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {2, "Logins and Role Assignments", "Login"})
        .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {3, "Function Control Definitions (FCDs) Permissive", "FCD_P"})
        .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {4, "Function Control Definitions (FCDs) Restrictive", "FCD_R"})
        .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {5, "Object Control Definitions (OCDs) Permissive", "OCD_P"})
        .AddNew(New Object() {"id", "name", "child_type_key"}, New Object() {6, "Object Control Definitions (OCDs) Restrictive", "OCD_R"})

      End If
      ' UpdateBatch commits the added rows locally, and MoveFirst puts the cursor on the first row
      ' so that ID and TypeKEY are valid straight after Refresh.
      .UpdateBatch(ADOR.AffectEnum.adAffectAll)
      .MoveFirst()

    End With
  End Sub

  ''' <summary>
  ''' Clears any filter and rewinds, because Find searches only forward. Under user-level security
  ''' SSeek(1) returns False, since only id 2 exists, and it leaves EOF set.
  ''' </summary>
  Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
    '* Housekeeping
    rstData.Filter = ADOR.FilterGroupEnum.adFilterNone
    rstData.MoveFirst()

    '* Procedure
    rstData.Find(" ID = " & ID)

    Return Not rstData.EOF

  End Function

  ''' <summary>
  ''' Only the name WHAT is accepted, and it does nothing. Any other name raises an error based on
  ''' vbObjectError with source PLSuper.ExecMethod.
  ''' </summary>
  Private Sub ICustomMethods_ExecMethod(Name As Object) Implements ICustomMethods.ExecMethod
    Select Case Name
      Case "WHAT"
      Case Else
        Err.Raise(vbObjectError, "PLSuper.ExecMethod", "Unsupported Custom Method " & Name & ".")
    End Select
  End Sub

  Private Sub IEditable_Update(ByVal Fields As Collection) Implements IEditable.Update

  End Sub
End Class
