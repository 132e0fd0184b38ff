''' <summary>
''' Holds the description of one parameter: a name, short and long descriptions, an integer
''' data-type code, and a default and example value typed as Object so that any kind of value fits.
''' CUserProc.AddParameter fills every field when it creates one and keys it by Name in its
''' collection.
''' </summary>
Public Class CPlugParameter

  Private mstrName As String
  Private mstrDesc As String
  Private mstrLongDesc As String
  Private mlngDataType As Integer
  Private mstrDefault As Object
  Private mstrExample As Object


  Public Property Name() As String
    Get
      Name = Me.mstrName
    End Get
    Set(ByVal Value As String)
      Me.mstrName = Value
    End Set
  End Property

  Public Property Description() As String
    Get
      Description = Me.mstrDesc
    End Get
    Set(ByVal Value As String)
      Me.mstrDesc = Value
    End Set
  End Property

  Public Property LongDescription() As String
    Get
      LongDescription = Me.mstrLongDesc
    End Get
    Set(ByVal Value As String)
      Me.mstrLongDesc = Value
    End Set
  End Property

  ''' <summary>
  ''' The brackets are needed because Default is a reserved word in Visual Basic.
  ''' </summary>
  Public Property [Default]() As Object
    Get
      [Default] = Me.mstrDefault
    End Get
    Set(ByVal Value As Object)
      Me.mstrDefault = Value
    End Set
  End Property

  Public Property Example() As Object
    Get
      Example = Me.mstrExample
    End Get
    Set(ByVal Value As Object)
      Me.mstrExample = value
    End Set
  End Property

  Public Property DataType() As Integer
    Get
      DataType = Me.mlngDataType
    End Get
    Set(ByVal Value As Integer)
      Me.mlngDataType = Value
    End Set
  End Property
End Class
