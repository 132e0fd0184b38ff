''' <summary>
''' Parses a derived-variable definition string into a variable name, SQL text and target field, and
''' exposes them as read/write properties, along with a SelectedValue that callers set. Both
''' constructors split the definition on "||" and take the parts in a fixed order: type, variable
''' name, SQL, target field. The longer constructor also keeps two connection strings.
''' </summary>
Public Class ALDerivedVariableInfo
	Private mstrSQL As String
	Public Property SQL() As String
		Get
			Return mstrSQL
		End Get
		Set(value As String)
			mstrSQL = value
		End Set
	End Property
	Private mstrTargetField As String
	Public Property TargetField() As String
		Get
			Return mstrTargetField
		End Get
		Set(value As String)
			mstrTargetField = value
		End Set
	End Property
	Private mstrVariableName As String
	Public Property VariableName() As String
		Get
			Return mstrVariableName
		End Get
		Set(value As String)
			mstrVariableName = value
		End Set
	End Property
	Public Sub New(ByVal VariableDefinition As String, ByVal RetrieveConn As String, ByVal SaveConn As String)
		mstrSaveConn = SaveConn
		mstrRetrieveConn = RetrieveConn
		mstrDefinition = VariableDefinition
		' A definition such as "X||Total||SELECT 1||amt" yields four parts. Fewer than four parts
		' makes the indexing below throw IndexOutOfRangeException, and any parts after the fourth
		' are ignored.
		Dim strParts() As String = Split(mstrDefinition, "||")
		mstrType = strParts(0)
		mstrVariableName = strParts(1)
		mstrSQL = strParts(2)
		mstrTargetField = strParts(3)
	End Sub

	Public Sub New(ByVal VariableDefinition As String)
		mstrDefinition = VariableDefinition
		Dim strParts() As String = Split(mstrDefinition, "||")
		mstrType = strParts(0)
		mstrVariableName = strParts(1)
		mstrSQL = strParts(2)
		mstrTargetField = strParts(3)
	End Sub

	Private mstrSaveConn As String

	Private mstrRetrieveConn As String

	Private mstrDefinition As String

	Private mstrType As String


	Private mstrSelectedValue As String
	Public Property SelectedValue() As String
		Get
			Return mstrSelectedValue
		End Get
		Set(value As String)
			mstrSelectedValue = value
		End Set
	End Property
End Class
