Imports System.Data.OleDb
Imports System.Xml.Serialization
Imports System.Reflection
Imports System.Data.SqlClient

''' <summary>
''' Maps a database table onto subclass properties and builds the SQL to load, insert, update and
''' delete one row per object. Subclasses register field-to-property mappings and foreign and child
''' exposers in the setup callbacks the constructor runs. Every load, insert, update and audit step
''' then walks that mapping list and reads or writes properties by name through CallByName and
''' reflection. Save branches on EditState: insertable objects go through a DataAdapter or ADODB
''' insert that fetches the new identity, updateable ones through a generated UPDATE, and children
''' are saved afterwards with the parent's ID. Auditable subclasses keep a per-property snapshot
''' after each load or save, so a later update writes only changed fields to an audit table.
''' </summary>
Public MustInherit Class CDataEntity

	''' <summary>
	''' Decides which branch Save takes: eInsertable runs an insert, eUpdateable runs an UPDATE; set
	''' to eUpdateable by every load and by a successful insert.
	''' </summary>
	Private meRecordState As RecordState

	Private mblnFieldPropMappingsDone As Boolean = False ' set to true when SetFieldPropertyMappings() is executed
	Private mstrTableName As String
	''' <summary>
	''' Primary key of the loaded or inserted row; used in every WHERE clause and copied into
	''' children's foreign key properties on Save.
	''' </summary>
	Private mobjID As Long ' Specificado en la base de datos

	Private mstrIDField As String
	'Specificado en el constructor DataEntity(BuildingTable as string, idField as string,etc)
	'Es importante quee esto valore corresponda al nombre real de la columna ID en la base de datos.
	Private mstrForeignKeyField As String
	Private mstrForeignKeyProperty As String ' slo utilizado para mapearlo con la foreignkeyfield = foreign key property = idproperty
	Private mstrIDProperty As String ' utilizada para poblar un CDataEntity ej: ID = obj.ID

	Private mblnUpdateable As Boolean
	Private meRelationBehavior As RelationBehaviorEnum
	Private mobjMasterRelation As Object

	Private mstrConnStr As String

	Private mblnIsAuditable As Boolean
	''' <summary>
	''' Snapshot of property values keyed by property name, taken after loads and audited saves; an
	''' update audit compares current values against it, so it must be filled before an eUpdate
	''' audit runs.
	''' </summary>
	Private mclnEntityValuesForAudit As Hashtable

	''' <summary>
	''' Quote characters placed around table and field names in generated SQL; the constructor sets
	''' square brackets, and callers may replace them, e.g. with backquotes, after construction.
	''' </summary>
	Private mstrTableNameSafeWrapperLeftChar As String
	Private mstrTableNameSafeWrapperRightChar As String
	Private mstrFieldNameSafeWrapperLeftChar As String
	Private mstrFieldNameSafeWrapperRightChar As String

	''' <summary>
	''' Child entities saved after this object; Save writes this object's ID into each child's
	''' ForeignKeyProperty before saving it.
	''' </summary>
	<XmlIgnoreAttribute()> Protected mclnChildren As ArrayList = New ArrayList

	''' <summary>
	''' Ordered field-to-property mappings; the order fixes the column order of generated INSERTs
	''' and, for the OLE DB insert, the order of the positional parameters.
	''' </summary>
	Private mlstFldPropMappings As List(Of CFieldPropertyMap) = New List(Of CFieldPropertyMap)
	Private mlstCForeignObjectExposers As List(Of CForeignObjectExposer) = New List(Of CForeignObjectExposer)
	Private mlstCChildObjectExposers As List(Of CChildObjectExposer) = New List(Of CChildObjectExposer)
	''' <summary>
	''' Public properties of the runtime subclass, read once in the constructor and searched by name
	''' for read-only checks, attributes and audit data types.
	''' </summary>
	Private mobjPropList() As PropertyInfo
	Private cmdGetIdentity As OleDbCommand ' made by the OLE DB insert only

	Private Delegate Sub delRecordObjectValueSetter(rowObject As Object, colName As String, val As Object)

#Region " Abstract functions "

	Protected MustOverride Sub SetFieldPropertyMappings()
	Protected MustOverride Sub SetForeignObjectExposers()
	Protected MustOverride Sub SetChildObjectExposers()
	Public MustOverride Function GetNewInstance() As Object
	Public MustOverride Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
	Public MustOverride Sub AddChild(ByVal obj As Object)

#End Region

#Region " Properties "

	<XmlIgnore()> _
	Public Property MasterRelation() As Object
		Get
			Return mobjMasterRelation
		End Get
		Set(ByVal Value As Object)
			mobjMasterRelation = Value
		End Set
	End Property

	Public Property ForeignKey() As String
		Get
			Return mstrForeignKeyField
		End Get
		Set(ByVal Value As String)
			mstrForeignKeyField = Value
		End Set
	End Property
	Public Property ForeignKeyProperty() As String
		Get
			Return mstrForeignKeyProperty
		End Get
		Set(ByVal value As String)
			mstrForeignKeyProperty = value
		End Set
	End Property
	Protected Property ConnectionString() As String
		Get
			Return mstrConnStr
		End Get
		Set(ByVal Value As String)
			mstrConnStr = Value
		End Set
	End Property

  Friend ReadOnly Property DBType() As String
    Get
      ' Any connection string whose trimmed text starts with Provider=Microsoft.Jet counts as
      ' ACCESS; every other string, including an empty one, yields SQLSERVER.
      If Trim(ConnectionString) Like "Provider=Microsoft.Jet*" Then
        Return "ACCESS"
      Else
        Return "SQLSERVER"
      End If

    End Get
  End Property


  ''' <summary>
  ''' The setup callbacks run first so the mapping and exposer lists are filled before any other
  ''' member uses them; the object starts insertable with ID 0.
  ''' </summary>
  Public Sub New(ByVal tableName As String, ByVal idField As String, ByVal idProperty As String, ByVal connectionString As String, Optional ByVal updateable As Boolean = True)
		mstrTableName = tableName
		mstrIDField = idField
		mstrIDProperty = idProperty
		mblnUpdateable = updateable
		mstrConnStr = connectionString
		SetFieldPropertyMappings()
		SetForeignObjectExposers()
		SetChildObjectExposers()
		mblnFieldPropMappingsDone = True ' keepflags indicating field property mappings are setup
		meRecordState = RecordState.eInsertable
		' Reflection over the runtime type, so properties declared by the subclass are included in
		' the cached list.
		mobjPropList = Me.GetType.GetProperties
		Me.TableNameSafeWrapperLeftChar = "["
		Me.TableNameSafeWrapperRightChar = "]"
		Me.FieldNameSafeWrapperLeftChar = "["
		Me.FieldNameSafeWrapperRightChar = "]"
	End Sub

	Protected Friend Function IsAuditable() As Boolean
		' A Static local in an instance method is kept per instance, so the attribute lookup runs
		' once per object and later calls return the cached flag.
		Static sobjRefreshed As Boolean = False
		If Not sobjRefreshed Then
      mblnIsAuditable = False
      ' Inherited attributes count too (the True argument), so a subclass of an auditable entity
      ' is auditable as well.
      Dim attribColl() As ALAuditableDataEntityAttribute = Me.GetType.GetCustomAttributes(GetType(ALAuditableDataEntityAttribute), True)
      mblnIsAuditable = attribColl.Length > 0
      sobjRefreshed = True
    End If
    Return mblnIsAuditable
  End Function

#Region " Properties "

  Public ReadOnly Property RelationBehaviour() As RelationBehaviorEnum
    Get
      Return meRelationBehavior
    End Get
  End Property

  Public ReadOnly Property Updateable() As Boolean
    Get
      Return mblnUpdateable
    End Get
  End Property

  Public Property EditState() As RecordState
    Get
      Return meRecordState
    End Get
    Set(ByVal Value As RecordState)
      meRecordState = Value
    End Set
  End Property

  Public Property ID() As Long
    Get
      Return mobjID
    End Get
    Set(ByVal Value As Long)
      mobjID = Value
    End Set
  End Property

  Public ReadOnly Property IDField() As String
    Get
      Return mstrIDField
    End Get
  End Property

  Public Property TableNameSafeWrapperLeftChar() As String
    Get
      Return mstrTableNameSafeWrapperLeftChar
    End Get
    Set(ByVal value As String)
      mstrTableNameSafeWrapperLeftChar = value
    End Set
  End Property

  Public Property TableNameSafeWrapperRightChar() As String
    Get
      Return mstrTableNameSafeWrapperRightChar
    End Get
    Set(ByVal value As String)
      mstrTableNameSafeWrapperRightChar = value
    End Set
  End Property

  Public Property FieldNameSafeWrapperLeftChar() As String
    Get
      Return mstrFieldNameSafeWrapperLeftChar
    End Get
    Set(ByVal value As String)
      mstrFieldNameSafeWrapperLeftChar = value
    End Set
  End Property

  Public Property FieldNameSafeWrapperRightChar() As String
    Get
      Return mstrFieldNameSafeWrapperRightChar
    End Get
    Set(ByVal value As String)
      mstrFieldNameSafeWrapperRightChar = value
    End Set
  End Property

#End Region

#End Region

#Region " Field Property Mapping Functions "

  Protected Sub AddFieldPropertyMap(ByVal fieldName As String, ByVal propertyName As String)
    ' Mappings without a type are treated as strings, which makes inserts bind them as VarChar and
    ' searches use LIKE.
    AddFieldPropertyMap(fieldName, propertyName, CData.SQLFormatEnum.eString)
  End Sub

  Protected Sub AddFieldPropertyMap(ByVal fieldName As String, ByVal propertyName As String, ByVal fieldType As CData.SQLFormatEnum)
    ' The cast relies on CData.SQLFormatEnum and FieldTypeEnum sharing numeric values; a size of
    ' -1 marks the field size as not given.
    mlstFldPropMappings.Add(New CFieldPropertyMap(fieldName, propertyName, CType(fieldType, FieldTypeEnum), -1, False))
  End Sub

  Protected Sub AddFieldPropertyMap(ByVal fieldName As String, ByVal propertyName As String, ByVal fieldType As CData.SQLFormatEnum, ByVal fieldSize As Long)
    mlstFldPropMappings.Add(New CFieldPropertyMap(fieldName, propertyName, CType(fieldType, FieldTypeEnum), fieldSize, False))
  End Sub

  Protected Sub AddForeignObjectExposer(ByVal propertyName As String, ByVal exposedPropertyName As String, ByVal exposedAs As GUIEditMethodEnum, ByVal foreignClassBlankInstance As Object)
    Dim objForExp As New CForeignObjectExposer(propertyName, exposedPropertyName, exposedAs, foreignClassBlankInstance)
    mlstCForeignObjectExposers.Add(objForExp)
  End Sub

  Protected Sub AddChildObjectExposer(ByVal childpropertyName As String, ByVal exposedAs As GUIEditMethodEnum, ByVal childClassBlankInstance As Object)
    Dim objChildExp As New CChildObjectExposer(childpropertyName, exposedAs, childClassBlankInstance)
    mlstCChildObjectExposers.Add(objChildExp)
  End Sub

  Public ReadOnly Property ForeignObjectExposers() As CForeignObjectExposer()
    Get
      ' ToArray hands back a new array, so callers cannot add or remove exposers through it,
      ' though the exposer objects themselves are shared.
      Return mlstCForeignObjectExposers.ToArray
    End Get
  End Property

  Public ReadOnly Property FieldPropertyMappings() As CFieldPropertyMap()
    Get
      Return mlstFldPropMappings.ToArray
    End Get
  End Property

  Public ReadOnly Property ChildrenExposers() As CChildObjectExposer()
    Get
      Return mlstCChildObjectExposers.ToArray
    End Get
  End Property

#End Region

#Region " Reflection-Based Functions "

  ''' <summary>
  ''' Returns True only when the named property carries ALWriteReadOnlyPropToDBAttribute, which lets
  ''' a property without a setter still be written by inserts and updates; unknown names return
  ''' False.
  ''' </summary>
  Private Function CanWriteReadonlyPropertyToDB(ByVal PropertyName As String) As Boolean
    Dim pi As PropertyInfo
    Dim mblnCanWrite As Boolean = False
		For Each pi In mobjPropList
			If pi.Name = PropertyName Then
				Dim attribColl() As ALWriteReadOnlyPropToDBAttribute = pi.GetCustomAttributes(GetType(ALWriteReadOnlyPropToDBAttribute), True)
        mblnCanWrite = attribColl.Length > 0
				Exit For
			End If
		Next
		Return mblnCanWrite
	End Function

	''' <summary>
	''' A property name not found on the type returns False, so unknown mapped names are treated as
	''' writable and later fail at CallByName.
	''' </summary>
	Private Function IsPropertyReadonly(ByVal PropertyName As String) As Boolean
		Dim pi As PropertyInfo
		Dim mblnreadonly As Boolean = False
		For Each pi In mobjPropList
			If pi.Name = PropertyName Then
				mblnreadonly = Not pi.CanWrite
				Exit For
			End If
		Next
		Return mblnreadonly
	End Function

#End Region

#Region " Insert/Update/Delete Functions "

  Private Function GetSafeTableName(ByVal tableNameUnsafe As String) As String
    Return Me.TableNameSafeWrapperLeftChar & tableNameUnsafe & Me.TableNameSafeWrapperRightChar
  End Function

  Private Function GetSafeFieldName(ByVal fieldNameUnsafe As String) As String
    Return Me.FieldNameSafeWrapperLeftChar & fieldNameUnsafe & Me.FieldNameSafeWrapperRightChar
  End Function


  ''' <summary>
  ''' Builds a parameterised INSERT for the DataAdapter: each included field adds a ? placeholder
  ''' and a parameter whose SourceColumn is the field name, so the adapter pulls values from the
  ''' DataRow filled by SetRowObjectValues rather than from this object.
  ''' </summary>
  Public Function GetInsertCommand() As OleDbCommand

		Dim fldpropmap As CFieldPropertyMap
		Dim firstfield As Boolean = True
		Dim mstrSQL_Fields As String = ""
		Dim mstrSQL_Values As String = ""
		Dim objValue As Object
    Dim cmd As New OleDbCommand
    Dim mblnARegularForeignKeyHasAlreadyBeenSavedInTheDB As Boolean = False

    cmd.CommandText = ""

    Dim mstrSQL As String = "INSERT INTO " & Me.GetSafeTableName(mstrTableName) & " ("

    For Each fldpropmap In mlstFldPropMappings
      ' A field is included when its property is writable, when it is the DT_STAMP field, or when
      ' the property has the write-read-only attribute; the other read-only properties are left
      ' out of the statement.
      If Not (IsPropertyReadonly(fldpropmap.PropertyName) And Not IsDateStamp(fldpropmap.FieldName) And Not Me.CanWriteReadonlyPropertyToDB(fldpropmap.PropertyName)) Then
        If firstfield Then
          firstfield = False
        Else
          mstrSQL_Fields &= ", "
          mstrSQL_Values &= ", "
        End If
        ' Remembers that the foreign key is already a mapped field so it is not appended a second
        ' time after the loop.
        If fldpropmap.FieldName = Me.ForeignKey Then
          mblnARegularForeignKeyHasAlreadyBeenSavedInTheDB = True
        End If
        mstrSQL_Fields &= Me.GetSafeFieldName(fldpropmap.FieldName)

        ' The property value is read only to choose a numeric parameter type; the value itself is
        ' bound later from the DataRow.
        objValue = CallByName(Me, fldpropmap.PropertyName, CallType.Get)

        ' OLE DB placeholders are positional, so each parameter must be added in the same
        ' iteration as its ?, keeping both lists in mapping order.
        mstrSQL_Values &= "?"

        If fldpropmap.FieldType = FieldTypeEnum.eDate Then cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.DBDate, 8, fldpropmap.FieldName)
        If fldpropmap.FieldType = FieldTypeEnum.eDateOnly Then cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.DBDate, 8, fldpropmap.FieldName)
        If fldpropmap.FieldType = FieldTypeEnum.eDateTime Then cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.Date, 8, fldpropmap.FieldName)
        If fldpropmap.FieldType = FieldTypeEnum.eString Then cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.VarChar).SourceColumn = fldpropmap.FieldName
        If fldpropmap.FieldType = FieldTypeEnum.eNumber Then
          ' The numeric parameter type follows the current value: a Long of 3,000,000,000 exceeds
          ' Integer.MaxValue and becomes BigInt, while a Long of 5 or an Integer falls to the
          ' Integer branch.
          If (TypeOf objValue Is Double) Or (TypeOf objValue Is [Single]) Then
            cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.[Double], 8, fldpropmap.FieldName)
          ElseIf TypeOf objValue Is Decimal Then
            cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.[Decimal], 8, fldpropmap.FieldName)
          ElseIf TypeOf objValue Is Long AndAlso (CLng(objValue) > Integer.MaxValue OrElse CLng(objValue) < Integer.MinValue) Then
            cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.BigInt, 8, fldpropmap.FieldName)
          Else
            cmd.Parameters.Add("@" & fldpropmap.FieldName, OleDbType.[Integer], 8, fldpropmap.FieldName)
          End If
        End If
      End If
    Next
    ' When the foreign key column is not mapped, it is still written, bound as Integer to the
    ' DataRow column that SetRowObjectValues fills from ForeignKeyProperty.
    If Not mblnARegularForeignKeyHasAlreadyBeenSavedInTheDB And Me.ForeignKey <> "" Then
      mstrSQL_Fields &= ", " & Me.GetSafeFieldName(Me.ForeignKey)
      mstrSQL_Values &= ", ?"
      cmd.Parameters.Add("@" & Me.ForeignKey, OleDbType.[Integer], 8, Me.ForeignKey)
    End If

    mstrSQL = "INSERT INTO " & Me.GetSafeTableName(mstrTableName) & " (" & mstrSQL_Fields & ") VALUES(" & mstrSQL_Values & ")"

    cmd.CommandText = mstrSQL

    Return cmd

  End Function

  ''' <summary>
  ''' Builds a literal INSERT with values embedded as text; unlike GetInsertCommand it skips every
  ''' read-only property, including DT_STAMP and attribute-marked ones, and adds no foreign key
  ''' column.
  ''' </summary>
  Public Function GetInsertSQL()

		Dim fldpropmap As CFieldPropertyMap
		Dim firstfield As Boolean = True
		Dim mstrSQL_Fields As String = ""
		Dim mstrSQL_Values As String = ""
		Dim objValue As Object

		Dim mstrSQL As String = "INSERT INTO " & Me.GetSafeTableName(mstrTableName) & " ("

    For Each fldpropmap In mlstFldPropMappings
      If Not IsPropertyReadonly(fldpropmap.PropertyName) Then
        If firstfield Then
          firstfield = False
        Else
          mstrSQL_Fields &= ", "
          mstrSQL_Values &= ", "
        End If
        mstrSQL_Fields &= Me.GetSafeFieldName(fldpropmap.FieldName)

        objValue = CallByName(Me, fldpropmap.PropertyName, CallType.Get)

        If TypeOf objValue Is Boolean Then
          ' Booleans are written as 1 or 0; every other value goes through CData.SQLFormatVal with
          ' the mapped field type.
          mstrSQL_Values &= IIf(CType(objValue, Boolean), "1", "0")
        Else
          mstrSQL_Values &= CData.SQLFormatVal(objValue, fldpropmap.FieldType, False)
        End If
      End If
    Next

    mstrSQL = "INSERT INTO " & Me.GetSafeTableName(mstrTableName) & " (" & mstrSQL_Fields & ") VALUES(" & mstrSQL_Values & ")"

    Return mstrSQL

  End Function

  Public Function GetDeleteSQL() As String
    ' Targets only the row whose ID field equals this object's ID; an object never loaded or
    ' inserted still has ID 0.
    Return "DELETE FROM " & Me.GetSafeTableName(mstrTableName) & " WHERE " & Me.GetSafeFieldName(Me.mstrIDField) & " = " & Me.ID
  End Function

  ''' <summary>
  ''' Builds a literal UPDATE of all writable or attribute-marked fields, keyed on the current ID,
  ''' which Save executes for updateable objects.
  ''' </summary>
  Public Function GetUpdateSQL() As Object
    Dim mstrSQL As String
    Dim fldpropmap As CFieldPropertyMap
    Dim mblnFirstField As Boolean = True
    Dim objValue As Object
    mstrSQL = "UPDATE " & Me.GetSafeTableName(mstrTableName) & " SET "
    For Each fldpropmap In mlstFldPropMappings
      If Not (IsPropertyReadonly(fldpropmap.PropertyName) And Not Me.CanWriteReadonlyPropertyToDB(fldpropmap.PropertyName)) Then
				If mblnFirstField Then
					mblnFirstField = False
				Else
					mstrSQL &= ", "
				End If
        mstrSQL &= Me.GetSafeFieldName(fldpropmap.FieldName) & " = "
				objValue = CallByName(Me, fldpropmap.PropertyName, CallType.Get)
				' A Nothing property value is written as SQL null, so clearing a property clears
				' the column.
				If objValue Is Nothing Then
					mstrSQL &= "null"
				Else
					If TypeOf objValue Is Boolean Then
            mstrSQL &= IIf(CType(objValue, Boolean), "1", "0")
          Else
            ' Enum values are converted to their Long number before formatting, so the column
            ' stores the numeric value rather than the member name.
            If IsEnumValue(objValue) Then
              objValue = CLng(objValue)
            End If
            mstrSQL &= CData.SQLFormatVal(objValue, fldpropmap.FieldType, False)
          End If
        End If
      End If
    Next
		mstrSQL &= " WHERE " & Me.GetSafeFieldName(Me.mstrIDField) & " = " & Me.ID
		Return mstrSQL
	End Function

#End Region

#Region " ListView Binder Functions "

  Public Sub ListViewAddChildHandler(ByVal sender As Object, ByVal e As EventArgs)
    ' Late-bound: the sender's Tag must hold an object whose own Tag is an entity; a new instance
    ' of that entity is linked to this object as its master before its window is shown.
    Dim objPopup As Object = sender.Tag.Tag.GetNewInstance
    objPopup.SetMasterRelationShip(Me)
    objPopup.GetWindowGUI()
  End Sub

  Public Sub ListViewAddHandler(ByVal sender As Object, ByVal e As EventArgs)
    sender.Tag.Tag.GetNewInstance().GetWindowGUI()
  End Sub

#End Region

#Region " Standard Button Handlers "

  Public Sub CancelButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
    ' The sender's parent window is closed and then disposed.
    sender.Parent.Close()
    sender.Parent.Dispose()
  End Sub

#End Region

#Region " Load Methods "


	''' <summary>
	''' Snapshots every mapped property by name; Hashtable.Add throws if two mappings share one
	''' property name, because the cleared table would then get the same key twice.
	''' </summary>
	Public Sub KeepEntityValuesForAudit()
		If mclnEntityValuesForAudit Is Nothing Then mclnEntityValuesForAudit = New Hashtable
		mclnEntityValuesForAudit.Clear()
		For Each fieldPropMap As CFieldPropertyMap In mlstFldPropMappings
			Dim objValue As Object = CallByName(Me, fieldPropMap.PropertyName, CallType.Get)
			mclnEntityValuesForAudit.Add(fieldPropMap.PropertyName, objValue)
		Next

	End Sub

  ''' <summary>
  ''' Returns False and leaves the object unchanged when no row has this id; on a match it fills the
  ''' properties, reloads child collections and, for auditable types, takes the audit snapshot.
  ''' </summary>
  Public Function GetByID(ByVal id As Long) As Boolean
    Dim drd As IDataReader
    Dim Data As New CData(mstrConnStr)
    Dim sql As String = "select * from " & Me.GetSafeTableName(mstrTableName) & " where " & Me.GetSafeFieldName(mstrIDField) & " = " & id
    drd = Data.GetDataReader(sql)
    Try
    If drd.Read Then
      GetByID = True
      Me.EditState = RecordState.eUpdateable
      Me.ID = id
      PopulateObjectFromRecord(drd, Me)

      If Me.IsAuditable Then Me.KeepEntityValuesForAudit()

    Else
      GetByID = False
    End If
    Finally
      ' Closing in Finally releases the reader and connection even when populating the object
      ' throws.
      drd.Close()
      Data.Connection.Close()
    End Try
    Data = Nothing
  End Function

  ''' <summary>
  ''' Requires MasterRelation to be set (SetMasterRelationShip) to an object exposing ID and
  ''' AddChild; loads every row whose foreign key equals the master's ID.
  ''' </summary>
  Public Function GetListOfChildrenForMaster() As ArrayList
    Dim clnCollection As New ArrayList
    Dim sql As String
    Dim obj As Object
    Dim drd As IDataReader
    Dim Data As New CData(mstrConnStr)
    sql = "select * from " & Me.GetSafeTableName(mstrTableName) & " where " & Me.GetSafeFieldName(ForeignKey) & " = " & Me.MasterRelation.ID
    drd = Data.GetDataReader(sql)
    Try
    While drd.Read
      obj = Me.GetNewInstance()
      PopulateObjectFromRecord(drd, obj)
      If Me.IsAuditable Then obj.KeepEntityValuesForAudit()
      clnCollection.Add(obj)
      ' Each loaded child is both returned and handed to the master's AddChild, which is how
      ' PopulateObjectFromRecord refills a parent's child collection.
      Me.MasterRelation.AddChild(obj)
    End While
    Finally
      drd.Close()
      Data.Connection.Close()
    End Try
    Data = Nothing
    Return clnCollection
  End Function

  ''' <summary>
  ''' searchWhat is a two-row array: row 0 holds property names and row 1 the matching values, one
  ''' criterion per column; matching criteria are joined with AND.
  ''' </summary>
  Public Function GetSearchedListOf(ByVal searchWhat As Array) As ArrayList
    Dim clnCollection As New ArrayList
    Dim drd As IDataReader
    Dim fieldPropMap As CFieldPropertyMap
    Dim strSearch As String
    Dim Data As New CData(mstrConnStr)
    Dim obj As Object
    Dim sql As String = "select * from " & Me.GetSafeTableName(mstrTableName) & " "
    If searchWhat.Length > 0 Then
      ' GetUpperBound(1) makes the method expect a two-dimensional array.
      For i As Integer = 0 To searchWhat.GetUpperBound(1)
        ' The name ID filters on the ID field only when its value is numeric; strSearch starts
        ' unassigned, and VB compares an unassigned string equal to "", so the first criterion
        ' starts the where clause.
        If searchWhat(0, i) = "ID" AndAlso IsNumeric(searchWhat(1, i)) Then
          If strSearch = "" Then
            strSearch = "where "
          Else
            strSearch &= " AND "
          End If
          strSearch &= " " & Me.GetSafeFieldName(mstrIDField) & " = " & CData.SQLFormatVal(searchWhat(1, i), CData.SQLFormatEnum.eNumber, False)
        End If
        For Each fieldPropMap In FieldPropertyMappings
          ' Property names are matched case-insensitively. For example, criteria Name with Jo% and
          ' Age with -1 give a LIKE test on the Name field and skip Age, because -1 means no
          ' filter for non-string fields and "" for string fields.
          If fieldPropMap.PropertyName.ToUpper = searchWhat(0, i).ToString.ToUpper Then

            If fieldPropMap.FieldType = FieldTypeEnum.eString Then
              If searchWhat(1, i) <> "" Then
                If strSearch = "" Then
                  strSearch = "where "
                Else
                  strSearch &= " AND "
                End If
                strSearch &= " " & Me.GetSafeFieldName(fieldPropMap.FieldName) & " like " & CData.SQLFormatVal(searchWhat(1, i), fieldPropMap.FieldType, False)
              End If
            Else
              If searchWhat(1, i) <> -1 Then
                If strSearch = "" Then
                  strSearch = "where "
                Else
                  strSearch &= " AND "
                End If
                strSearch &= " " & Me.GetSafeFieldName(fieldPropMap.FieldName) & " = " & CData.SQLFormatVal(searchWhat(1, i), fieldPropMap.FieldType, False)
              End If
            End If
            ' Only the first mapping whose property name matches is used for each criterion.
            Exit For
          End If
        Next
      Next
    End If
    sql &= strSearch
    drd = Data.GetDataReader(sql)
    Try
    While drd.Read
      obj = GetNewInstance()
      PopulateObjectFromRecord(drd, obj)
      If Me.IsAuditable Then obj.KeepEntityValuesForAudit()
      clnCollection.Add(obj)
    End While
    Finally
      drd.Close()
      Data.Connection.Close()
    End Try
    Data = Nothing
    Return clnCollection
  End Function


  Public Overridable Function GetListOf() As ArrayList
    Return GetListOf(Nothing, Nothing)
  End Function

  Public Overridable Function GetListOf(ByVal filter As CDataEntityFilter) As ArrayList
    Return GetListOf(filter, Nothing)
  End Function

  Public Overridable Function GetListOf(ByVal filter As CDataEntityFilter, ByVal orderByProperty As String) As ArrayList

    Dim clnCollection As New ArrayList
    Dim drd As IDataReader
    Dim foundProp As Boolean

    Dim Data As New CData(mstrConnStr)
    Dim obj As Object
    Dim sql As String = "select * from " & Me.GetSafeTableName(mstrTableName) & " "
    ' The filter's output is appended as given, so it must start with its own WHERE keyword if it
    ' needs one.
    If Not filter Is Nothing Then sql &= filter.GetOutput()
    If orderByProperty IsNot Nothing AndAlso orderByProperty <> "" Then
      Dim orderByFieldName As String = ""
      foundProp = False

      ' The order-by name is a property name and is translated to its mapped field,
      ' case-insensitively; the name ID falls back to the ID field when no mapping matches.
      For Each fieldPropMap As CFieldPropertyMap In Me.FieldPropertyMappings
        If fieldPropMap.PropertyName.ToUpper = orderByProperty.ToUpper Then
          orderByFieldName = fieldPropMap.FieldName
          foundProp = True
          Exit For
        End If
      Next

      If Not foundProp And orderByProperty.ToUpper = "ID" Then orderByFieldName = Me.IDField

      ' The field name is used without the safe wrappers, and rows are always sorted ascending.
      sql &= " ORDER BY " & orderByFieldName & " ASC"

    End If

    drd = Data.GetDataReader(sql)
    Try
    While drd.Read
      obj = GetNewInstance()
      PopulateObjectFromRecord(drd, obj)
      If Me.IsAuditable Then obj.KeepEntityValuesForAudit()
      clnCollection.Add(obj)
    End While
    Finally
      drd.Close()
      Data.Connection.Close()
    End Try
    Data = Nothing
    Return clnCollection
  End Function

  ''' <summary>
  ''' Writable properties are set through CallByName; read-only ones go through the hidden setter
  ''' method convention in SetReadonlyPropertyValue. The read-only check uses this instance's
  ''' property list, so obj is expected to have the same properties.
  ''' </summary>
  Private Sub SetPropertyValue(ByVal objDataEntity As CDataEntity, ByVal propertyName As String, ByVal val As Object)
    If Not Me.IsPropertyReadonly(propertyName) Then
      CallByName(objDataEntity, propertyName, CallType.Let, val)
    Else
      Me.SetReadonlyPropertyValue(objDataEntity, propertyName, val)
    End If
  End Sub

  ''' <summary>
  ''' With IsNewRecord True the ID is not copied and the object stays insertable, so saving it
  ''' inserts a new row; otherwise it takes the row's ID and becomes updateable.
  ''' </summary>
  Private Sub PopulateObjectFromRecord(ByVal drd As IDataReader, ByRef obj As Object, Optional ByVal IsNewRecord As Boolean = False)
    If Not IsNewRecord Then
      obj.ID = drd(mstrIDField)
      obj.EditState = RecordState.eUpdateable
    Else
      obj.EditState = RecordState.eInsertable
    End If
    For i As Integer = 0 To drd.FieldCount - 1
      For Each fieldPropMap As CFieldPropertyMap In mlstFldPropMappings
        ' Column names are compared to mapped field names with plain =, unlike the ToUpper matches
        ' used elsewhere; columns without a mapping are ignored.
        If drd.GetName(i) = fieldPropMap.FieldName Then
          ' DBNull columns leave the property at its current value instead of clearing it.
          If Not drd.IsDBNull(i) Then SetPropertyValue(obj, fieldPropMap.PropertyName, drd.GetValue(i))
					Exit For
				End If
      Next
    Next
    ' Each child collection is cleared and reloaded eagerly; since loading a child populates it
    ' the same way, the whole child tree below this row is read from the database.
    Dim objChildrenExposers As Array = obj.ChildrenExposers
    For i As Integer = 0 To UBound(objChildrenExposers)
      Dim chldexp As CChildObjectExposer = objChildrenExposers(i)
      Dim objColl As ArrayList = CallByName(obj, chldexp.ChildPropertyName, CallType.Get)
      objColl.Clear()
      Dim objChildBlankInstance As CDataEntity = chldexp.ChildClassBlankInstance
      objChildBlankInstance.SetMasterRelationShip(obj)
      ' The blank child instance looks up rows by obj's ID and passes each one to obj's AddChild.
      objChildBlankInstance.GetListOfChildrenForMaster()
    Next
  End Sub

  Private Sub SetReadonlyPropertyValue(ByRef obj As Object, ByVal PropertyName As String, ByVal Val As Object)

    Dim pi As MethodInfo
    ' Looks for a non-public instance method named _setreadonlyprop_ followed by the property
    ' name, declared directly on obj's runtime type; if none exists the value is silently dropped.
    pi = obj.GetType.GetMethod("_setreadonlyprop_" & PropertyName, BindingFlags.DeclaredOnly Or BindingFlags.NonPublic Or BindingFlags.Instance)
    If Not pi Is Nothing Then
      Dim args(0) As Object
      args(0) = Val
      pi.Invoke(obj, BindingFlags.InvokeMethod, Nothing, args, Nothing)
    End If

  End Sub

	Private Function IsDateStamp(ByVal fieldName As String) As Boolean
		' The field named DT_STAMP, in any letter case, is the timestamp column that inserts fill
		' with the current time.
		Return fieldName.ToUpper = "DT_STAMP"
	End Function

  ''' <summary>
  ''' Writes mapped values into a DataRow or an ADODB recordset through the same late-bound indexer,
  ''' so both insert paths share the field rules.
  ''' </summary>
  Private Sub SetRowObjectValues(ByVal rowObject As Object)
    Dim fieldPropMap As CFieldPropertyMap
    Dim objValue As Object
    Dim mblnARegularForeignKeyHaveAlreadyBeenSetInRowObject As Boolean = False
    For Each fieldPropMap In mlstFldPropMappings
      ' Same inclusion rule as GetInsertCommand: DT_STAMP, writable properties and
      ' attribute-marked properties, which keeps the DataRow columns in step with the command's
      ' parameters.
      If (IsDateStamp(fieldPropMap.FieldName) Or Not IsPropertyReadonly(fieldPropMap.PropertyName)) Or Me.CanWriteReadonlyPropertyToDB(fieldPropMap.PropertyName) Then
				objValue = CallByName(Me, fieldPropMap.PropertyName, CallType.Get)
        If fieldPropMap.FieldName = Me.ForeignKey Then mblnARegularForeignKeyHaveAlreadyBeenSetInRowObject = True
				If objValue Is Nothing Then
					rowObject(fieldPropMap.FieldName) = DBNull.Value
				ElseIf fieldPropMap.FieldType = FieldTypeEnum.eDate Or fieldPropMap.FieldType = FieldTypeEnum.eDateOnly Or fieldPropMap.FieldType = FieldTypeEnum.eDateTime Then
					' DateTime.MinValue stands for no date: it becomes DBNull, except in DT_STAMP,
					' where it becomes the current time.
					If objValue = DateTime.MinValue Then
						If IsDateStamp(fieldPropMap.FieldName) Then
							Dim today As DateTime = Now
							rowObject(fieldPropMap.FieldName) = today
						Else
							rowObject(fieldPropMap.FieldName) = DBNull.Value
						End If
					Else
						rowObject(fieldPropMap.FieldName) = objValue
					End If
				Else
          rowObject(fieldPropMap.FieldName) = objValue
        End If
      End If
    Next
    ' When the foreign key column is not mapped, its value comes from ForeignKeyProperty, which
    ' Save sets on children before saving them.
    If Not mblnARegularForeignKeyHaveAlreadyBeenSetInRowObject And Not Me.ForeignKeyProperty = "" Then
      objValue = CallByName(Me, Me.ForeignKeyProperty, CallType.Get)
      rowObject(Me.ForeignKey) = objValue
    End If
  End Sub

  Private Sub InsertObjectIntoDB()

    Dim objDataSet As New System.Data.DataSet
    Dim objDadapter As OleDb.OleDbDataAdapter
    Dim dat As DataTable
    Dim objrwNewRecord As DataRow

    Dim sql As String

    Dim data As New CData(mstrConnStr)

    ' The always-false condition returns no rows but gives the adapter or recordset the table's
    ' column layout for building a new row.
    sql = "select * from " & Me.GetSafeTableName(mstrTableName) & " where 1=0"

    If data.ProviderType = "OLEDB" Then

      Dim oleDbCmd As New OleDbCommand(sql, data.Connection)
      objDadapter = New OleDbDataAdapter(oleDbCmd)
      objDadapter.Fill(objDataSet)
      ' The adapter inserts with the parameterised command, whose parameters read values from the
      ' new row by column name.
      objDadapter.InsertCommand = Me.GetInsertCommand

      dat = objDataSet.Tables(0)
      objrwNewRecord = dat.NewRow

      SetRowObjectValues(objrwNewRecord)
      dat.Rows.Add(objrwNewRecord)

      cmdGetIdentity = New OleDbCommand
      cmdGetIdentity.CommandText = "SELECT @@IDENTITY"
      cmdGetIdentity.Connection = data.Connection
      objDadapter.InsertCommand.Connection = data.Connection

      ' After each inserted row the handler runs SELECT @@IDENTITY on the same connection and
      ' writes the new key into the row, which the next line copies into ID.
      AddHandler objDadapter.RowUpdated, AddressOf HandleRowUpdated

      objDadapter.Update(dat)

      Me.EditState = RecordState.eUpdateable
      Me.ID = dat.Rows(0)(mstrIDField)
    End If

    ' The ADODB path opens a keyset, optimistically locked recordset; 1 and 3 are the ADO
    ' constants named by the locals, and the new ID is read from the recordset after Update. Any
    ' other ProviderType inserts nothing and leaves ID and EditState unchanged.
    If data.ProviderType = "ODBC" Then
      Dim mobjConnection As Object
      Dim mobjRecordSet As Object
      Dim adOpenKeyset As Long = 1
      Dim adLockOptimistic As Long = 3
      Dim MConnStr As String = mstrConnStr

      mobjConnection = CreateObject("ADODB.Connection")
      mobjRecordSet = CreateObject("ADODB.Recordset")

      mobjConnection.ConnectionString = MConnStr
      mobjConnection.Open()
      mobjRecordSet.Open(sql, mobjConnection, adOpenKeyset, adLockOptimistic)
      mobjRecordSet.AddNew()

      SetRowObjectValues(mobjRecordSet)

      mobjRecordSet.Update()
      Me.ID = mobjRecordSet(mstrIDField).Value
      Me.EditState = RecordState.eUpdateable

      mobjRecordSet.Close()
      mobjRecordSet = Nothing
      mobjConnection.Close()
      mobjConnection = Nothing
    End If

  End Sub

	''' <summary>
	''' Writes one dataentityaudit row per audited field: every field on insert, only fields whose
	''' value differs from the snapshot on update. The row records table, field, type code, time,
	''' accessor -1, entity ID, action letter and the value in a column chosen by type.
	''' </summary>
	Private Sub UpdateAuditTrail(ByVal auditAction As AuditActionEnum)
		Dim mstrSQL As String
		Dim mstrValueField As String = ""
		Dim mstrDataType As String = ""
		Dim mstrAuditActionCode As String = "" ' used to store the i/u/d insert/update/delete action
		Dim mstrFieldValue As String = ""
		Dim mdatCurrentDateTime As DateTime = Now
		Dim objOldValue As Object

		Dim data As New CData(mstrConnStr)

		Select Case auditAction
			Case AuditActionEnum.eInsert
				mstrAuditActionCode = "I"
			Case AuditActionEnum.eUpdate
				mstrAuditActionCode = "U"
			Case AuditActionEnum.eDelete
				mstrAuditActionCode = "D"
		End Select

		For Each fieldPropMap As CFieldPropertyMap In mlstFldPropMappings
			Dim objNewValue As Object
			Dim mblnShouldSaveAuditInfo As Boolean = False
			Dim accesorID As Long = -1
			' New values are normalised before comparison: Booleans become 1 or 0 and enums their
			' Long value; old values get only the Boolean conversion.
			objNewValue = CallByName(Me, fieldPropMap.PropertyName, CallType.Get)
			If objNewValue IsNot Nothing Then
				If TypeOf objNewValue Is Boolean Then
					objNewValue = IIf(CBool(objNewValue), 1, 0)
				ElseIf IsEnumValue(objNewValue) Then
					objNewValue = CLng(objNewValue)
				End If
			End If
			If auditAction = AuditActionEnum.eUpdate Then
				objOldValue = mclnEntityValuesForAudit(fieldPropMap.PropertyName)
				If TypeOf objOldValue Is Boolean Then objOldValue = IIf(CBool(objOldValue), 1, 0)
			End If
			If auditAction = AuditActionEnum.eInsert Then
				mblnShouldSaveAuditInfo = True
			ElseIf objNewValue <> objOldValue Then
				mblnShouldSaveAuditInfo = True
			End If
			If mblnShouldSaveAuditInfo Then
				If fieldPropMap.FieldType = FieldTypeEnum.eNumber Then
					mstrFieldValue = CData.SQLFormatVal(objNewValue, CData.SQLFormatEnum.eNumber, False)
					' Number fields get type code N when the property type is integral, Boolean,
					' an enum or a nullable of these, and F otherwise; for example an Integer
					' property goes to val_num and a Decimal property to val_float.
					For mintProperty As Integer = 0 To mobjPropList.Length - 1
						If mobjPropList(mintProperty).Name.ToUpper = fieldPropMap.PropertyName.ToUpper Then
							Dim propType As Type = mobjPropList(mintProperty).PropertyType
							If propType Is GetType(Short) Or propType Is GetType(Integer) Or propType Is GetType(Long) Or _
							   propType Is GetType(UShort) Or propType Is GetType(UInteger) Or propType Is GetType(ULong) Or _
							   propType Is GetType(Nullable(Of Short)) Or propType Is GetType(Nullable(Of Integer)) Or propType Is GetType(Nullable(Of Long)) Or _
							   propType Is GetType(Nullable(Of UShort)) Or propType Is GetType(Nullable(Of UInteger)) Or propType Is GetType(Nullable(Of ULong)) Or _
							   propType Is GetType(Boolean) Or propType.IsEnum Or (propType.IsGenericType AndAlso propType.GetGenericArguments()(0).IsEnum) Then
								mstrDataType = "N"
							Else
								mstrDataType = "F"
							End If
							Exit For
						End If
					Next
				End If
				If fieldPropMap.FieldType = FieldTypeEnum.eDate Then
					mstrFieldValue = CData.SQLFormatVal(objNewValue, CData.SQLFormatEnum.eDate, False)
					mstrDataType = "D"
				End If
				If fieldPropMap.FieldType = FieldTypeEnum.eDateOnly Then
					mstrFieldValue = CData.SQLFormatVal(objNewValue, CData.SQLFormatEnum.eDateOnly, False)
					mstrDataType = "D"
				End If
				If fieldPropMap.FieldType = FieldTypeEnum.eDateTime Then
					mstrFieldValue = CData.SQLFormatVal(objNewValue, CData.SQLFormatEnum.eDateTime, False)
					mstrDataType = "D"
				End If
				If fieldPropMap.FieldType = FieldTypeEnum.eString Then
					mstrFieldValue = CData.SQLFormatVal(objNewValue, CData.SQLFormatEnum.eString, False)
					mstrDataType = "S"
				End If
				' A Nothing value is stored as SQL null in whichever value column the type code
				' selects.
				If objNewValue Is Nothing Then mstrFieldValue = "null"
				If mstrDataType = "N" Then mstrValueField = "val_num"
				If mstrDataType = "F" Then mstrValueField = "val_float"
				If mstrDataType = "S" Then mstrValueField = "val_str"
				If mstrDataType = "D" Then mstrValueField = "val_date"
				mstrSQL = "insert into dataentityaudit(tbl, fld, data_type, audit_date, accesor_id, entity_id, audit_action, " & mstrValueField & ")"
				mstrSQL &= String.Format(" values('{0}', '{1}', '{2}', {3}, {4}, {5}, '{6}', {7})", mstrTableName, fieldPropMap.FieldName, mstrDataType, CData.SQLFormatVal(mdatCurrentDateTime, CData.SQLFormatEnum.eDateTime, False), accesorID, Me.ID, mstrAuditActionCode, mstrFieldValue)
				data.ExecTransaction(mstrSQL)
			End If
		Next

		data.DisConnect()

		' Insert and update refresh the snapshot, so the next update audits only changes made
		' after this save.
		If auditAction <> AuditActionEnum.eDelete Then
			Me.KeepEntityValuesForAudit()
		End If

	End Sub

  ''' <summary>
  ''' Reloads properties marked with ALRefreshDataEntityPropertyAfterInsertAttribute from a fresh
  ''' instance read by the new ID, so after an insert those properties hold the values stored in the
  ''' row.
  ''' </summary>
  Private Sub RefreshRefreshablePropertiesAfterInsert()
    Dim mintProperty As Integer
    Dim mcolNames As New ArrayList
    For mintProperty = 0 To mobjPropList.Length - 1
      Dim attribColl() As ALRefreshDataEntityPropertyAfterInsertAttribute = mobjPropList(mintProperty).GetCustomAttributes(GetType(ALRefreshDataEntityPropertyAfterInsertAttribute), True)
      If attribColl.Length > 0 Then
        'Attribute has been set for given property.
        mcolNames.Add(mobjPropList(mintProperty).Name)
      End If
    Next
    If mcolNames.Count > 0 Then
      'Refresh the properties on this object...
      Dim objClone As CDataEntity = Me.GetNewInstance
      objClone.GetByID(Me.ID)
      For Each PropertyName As String In mcolNames
        Dim objValue As Object = CallByName(objClone, PropertyName, CallType.Get)
        Me.SetPropertyValue(Me, PropertyName, objValue)
      Next
    End If
	End Sub

  ''' <summary>
  ''' Insertable objects are inserted, refreshed and audited; updateable ones get the UPDATE and
  ''' audit; anything else throws. Children are saved last in both branches because they need this
  ''' object's ID as their foreign key.
  ''' </summary>
  Public Overridable Sub Save()

    If Me.meRecordState = RecordState.eInsertable Then

      InsertObjectIntoDB()
      RefreshRefreshablePropertiesAfterInsert()
			If Me.IsAuditable Then
				Me.UpdateAuditTrail(AuditActionEnum.eInsert)
			End If

			For Each entityChild As CDataEntity In mclnChildren
        ' The child's foreign key is set just before its save, so children added before the first
        ' insert still get the newly assigned ID.
        CallByName(entityChild, entityChild.ForeignKeyProperty, CallType.Let, ID)
        entityChild.Save()
      Next
    ElseIf Me.Updateable Then
      Dim data As CData
      data = New CData(mstrConnStr)
      data.ExecTransaction(GetUpdateSQL())
			If Me.IsAuditable Then
        Me.UpdateAuditTrail(AuditActionEnum.eUpdate)
      End If
      For Each entityChild As CDataEntity In mclnChildren
        CallByName(entityChild, entityChild.ForeignKeyProperty, CallType.Let, ID)
        entityChild.Save()
      Next
      Try
        ' Errors while closing the connection are swallowed so a completed update does not fail at
        ' cleanup.
        data.Connection.Close()
      Catch ex As Exception
      End Try
    Else
      Throw New Exception("This object is not updateable")
    End If

  End Sub

  Public Sub HandleRowUpdated(ByVal sender As Object, ByVal e As OleDb.OleDbRowUpdatedEventArgs)
    ' Only successful insert rows get their key; Integer.Parse limits the identity to the Int32
    ' range.
    If e.Status = UpdateStatus.Continue And e.StatementType = StatementType.Insert Then
      e.Row(mstrIDField) = Integer.Parse(cmdGetIdentity.ExecuteScalar().ToString())
      ' AcceptChanges marks the row unchanged after its key is written, so that change is not
      ' treated as a pending edit.
      e.Row.AcceptChanges()
    End If
  End Sub

  Public Function GetNewFilter() As CDataEntityFilter
    Return New CDataEntityFilter(Me)
  End Function

  ''' <summary>
  ''' Returns the smallest ID in the table, using a new connection for each call.
  ''' </summary>
  Public Function GetMinID() As Long
    Dim d As New CData(Me.mstrConnStr)
    Dim sql As String = "select min(" & Me.GetSafeFieldName(mstrIDField) & ") FROM " & Me.GetSafeTableName(mstrTableName)
    Dim minID As Long = d.ExecuteScalar(sql)
    d.DisConnect()
    Return minID
  End Function
  ''' <summary>
  ''' Cache of string field sizes keyed by property name, filled once per instance by
  ''' StringPropertyFieldSizes.
  ''' </summary>
  Private mclnStringFieldSizes As New Specialized.NameValueCollection

  ''' <summary>
  ''' Pass in the string propertyname. Returns with the size (as a long) of how long the *FIELD* is that has been mapped to this input property.
  ''' </summary>
  ''' <param name="propertyName">The string property mapped to the string field in this entity.</param>
  ''' <returns>long - how large is the field size for this given property.</returns>
  ''' <remarks>Returns -2 if cannot find the propertyname passed in in the collection of field mappings.</remarks>
  Public Function GetStringPropertySize(ByVal propertyName As String) As Long
    'Loop through the field/property mappings...
    For Each fpm In mlstFldPropMappings
      ' The property must be mapped and also present in the size cache; for example, a property
      ' Name mapped to a string column with MaxLength 50 returns 50.
      If fpm.PropertyName.ToUpper = propertyName.ToUpper Then
        'found the propertyname parameter in the list...
        'Loop through our collection of fields and sizes...
        For Each fieldName In StringPropertyFieldSizes.AllKeys
          If fieldName.ToUpper = propertyName.ToUpper Then
            'we found the field!...
            Return CLng(mclnStringFieldSizes.Item(fieldName))
          End If
        Next
      End If
    Next
    Return -2
  End Function

  ''' <summary>
  ''' Returns the names of the string properties mapped in this class with the sizes of their fields.
  ''' </summary>
  ''' <value>Collection of names and sizes of fields that can be assigned in database.</value>
  ''' <returns>System.Collections.Specialized.NameValueCollection</returns>
  ''' <remarks>Values from all string fields in this table will be added with their size...</remarks>
  Private ReadOnly Property StringPropertyFieldSizes() As Specialized.NameValueCollection
    Get
      'See if we have already instantiated our collection of string fields?
      Static msBln_HasGettedFieldList As Boolean = False
      ' A Static local kept per instance limits the schema query to the first access; later calls
      ' return the cached collection.
      If Not msBln_HasGettedFieldList Then

        msBln_HasGettedFieldList = True
        'Instantiate the field collection...
        Dim oData As New CData(mstrConnStr)
        Dim colDCols() As DataColumn
        colDCols = oData.GetSchema_TableColumns(mstrTableName)
        'Cycle through the column collection...
        For i As Int16 = 0 To CType(colDCols.Length - 1, Int16)
          'Cycle through our fields...
          For Each fieldPropMap As CFieldPropertyMap In mlstFldPropMappings
            ' Only fields mapped as strings are recorded, keyed by their property name, with the
            ' column's MaxLength as the value.
            If fieldPropMap.FieldType = FieldTypeEnum.eString AndAlso fieldPropMap.FieldName.ToUpper = colDCols(i).ColumnName.ToUpper Then
              'Add records to our string field collection...
              mclnStringFieldSizes.Add(fieldPropMap.PropertyName, CStr(colDCols(i).MaxLength))
            End If
          Next
        Next
      End If
      Return mclnStringFieldSizes
    End Get
  End Property

  Public Sub DeleteCurrent()
    Dim sql As String
    Dim data As New CData(Me.mstrConnStr)
    ' Deletes the row by ID only; EditState, ID and the audit trail are left untouched.
    sql = "DELETE FROM " & Me.GetSafeTableName(mstrTableName) & " WHERE " & Me.GetSafeFieldName(mstrIDField) & " = " & Me.ID
    data.ExecTransaction(sql)
    data.DisConnect()
    data = Nothing
  End Sub

  ''' <summary>
  ''' Counts every row in the table, ignoring any filter, and runs a new query on each read.
  ''' </summary>
  Public Overridable ReadOnly Property Count() As Long
    Get
      Dim d As New CData(Me.mstrConnStr)
      Dim sql As String = "SELECT COUNT (*) FROM " & Me.GetSafeTableName(mstrTableName)
      Dim Val As Long = d.ExecuteScalar(sql)
      d.DisConnect()
      Return Val
    End Get
  End Property

  ''' <summary>
  ''' Return object which has been loaded with property values from the DB table.
  ''' </summary>
  ''' <param name="id">Long ID which you'd like to load property values from the database.</param>
  ''' <returns>CDataEntity</returns>
  Public Function GetNewClonedInstance(ByVal id As Long) As CDataEntity
    Dim drd As IDataReader
    Dim Data As New CData(mstrConnStr)
    Dim obj As CDataEntity
    Dim sql As String = "select * from " & Me.GetSafeTableName(mstrTableName) & " where " & Me.GetSafeFieldName(mstrIDField) & " = " & id
    drd = Data.GetDataReader(sql)
    Try
    If drd.Read Then
      obj = GetNewInstance()
      ' Passing True leaves the clone insertable with no ID, so saving it creates a new row; when
      ' no row matches, the unassigned obj is returned as Nothing.
      PopulateObjectFromRecord(drd, obj, True)
    End If
    Finally
      drd.Close()
      Data.Connection.Close()
    End Try
    Data = Nothing
    Return obj
  End Function

#End Region

#Region " ForeignProperty and Child Exposers "

  ''' <summary>
  ''' Mapped by UpdateAuditTrail to the action letters I, U and D written to the audit table.
  ''' </summary>
  Private Enum AuditActionEnum As Long
    eInsert = 1
    eUpdate = 2
    eDelete = 3
  End Enum

  Public Enum RelationBehaviorEnum
    eList = 1
    eDropDown = 2
  End Enum

  ''' <summary>
  ''' The two states Save distinguishes: eInsertable leads to an insert, eUpdateable to an UPDATE.
  ''' </summary>
  Public Enum RecordState
    eInsertable = 1
    eUpdateable = 2
  End Enum

#End Region

#Region " Foreign Object Exposer Class "

  ''' <summary>
  ''' Describes a property that refers to another entity: the property name, the property of the
  ''' foreign entity shown for it, how it is edited and a blank instance of the foreign class.
  ''' </summary>
  Public Class CForeignObjectExposer
    Public PropertyName As String
    Public ExposedProperty As String
    Public ExposedAs As GUIEditMethodEnum
    Public ForeignClassBlankInstance As Object
    ''' <summary>
    ''' A parameterless constructor keeps the type constructible without arguments, as XmlSerializer
    ''' requires.
    ''' </summary>
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal propertyName As String, ByVal exposedPropertyName As String, ByVal exposedAs As GUIEditMethodEnum, ByVal foreignClassBlankInstance As Object)
      Me.PropertyName = propertyName
      Me.ExposedProperty = exposedPropertyName
      Me.ExposedAs = exposedAs
      Me.ForeignClassBlankInstance = foreignClassBlankInstance
    End Sub
  End Class

  ''' <summary>
  ''' Describes a child collection property; PopulateObjectFromRecord clears it and reloads it
  ''' through the blank child instance.
  ''' </summary>
  Public Class CChildObjectExposer
    Public ChildPropertyName As String
    Public ExposedAs As GUIEditMethodEnum
    Public ChildClassBlankInstance As Object
    Public Sub New()
      MyBase.New()
    End Sub
    Public Sub New(ByVal childPropertyname As String, ByVal exposedAs As GUIEditMethodEnum, ByVal childClassBlankInstance As Object)
      Me.ChildPropertyName = childPropertyname
      Me.ExposedAs = exposedAs
      Me.ChildClassBlankInstance = childClassBlankInstance
    End Sub
  End Class

#End Region

End Class
