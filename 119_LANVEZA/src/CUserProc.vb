''' <summary>
''' Describes one add-in procedure: its name, descriptions, usage text, three free text fields and
''' an ordered list of parameters. The parameter collection is created by the first AddParameter
''' call. Until then the read members treat the missing collection as zero parameters instead of
''' failing.
''' </summary>
Public Class CUserProc

  Private mstrName As String
  Private mstrDesc As String
  Private mclnParameters As Collection
  Private mstrInstructions As String
  Private mstrUseWhen As String
  Private mstrOtherA As String
  Private mstrOtherB As String
  Private mstrOtherC As String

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

  ''' <summary>
  ''' Index is an Integer, so this reads by position. The VB Collection is 1-based, so the first
  ''' parameter is Parameter(1), and an index outside 1 to ParameterCount raises an error from
  ''' Collection.Item.
  ''' </summary>
  Public ReadOnly Property Parameter(ByVal Index As Integer) As CPlugParameter
    Get
      If Me.mclnParameters Is Nothing Then
        Parameter = Nothing
      Else
        Parameter = Me.mclnParameters.Item(Index)
      End If
    End Get
  End Property

  Public ReadOnly Property ParameterCount() As Integer
    Get
      If Me.mclnParameters Is Nothing Then
        ParameterCount = 0
      Else
        ParameterCount = Me.mclnParameters.Count
      End If
    End Get
  End Property

  ''' <summary>
  ''' Builds a CPlugParameter from the arguments and appends it keyed by Name, so order follows call
  ''' order. The Collection raises an error when a second parameter has the same name.
  ''' </summary>
  Public Sub AddParameter(ByVal Name As String, ByVal Description As String, ByVal DataType As Integer, ByVal LongDesc As String, ByVal DefaultValue As Object, ByVal Example As Object)

    If Me.mclnParameters Is Nothing Then
      Me.mclnParameters = New Collection
    End If

    Dim tmpParam As New CPlugParameter

    With tmpParam

      .Name = Name
      .Description = Description
      .DataType = DataType
      .LongDescription = LongDesc
      .Default = DefaultValue
      .Example = Example
      mclnParameters.Add(tmpParam, .Name)

    End With

    ' Only the local reference is cleared; the collection still holds the object.
    tmpParam = Nothing

  End Sub

  Public Property Instructions() As String
    Get
      Instructions = Me.mstrInstructions
    End Get
    Set(ByVal Value As String)
      Me.mstrInstructions = Value
    End Set
  End Property

  Public Property UseWhen() As String
    Get
      UseWhen = Me.mstrUseWhen
    End Get
    Set(ByVal Value As String)
      Me.mstrUseWhen = Value
    End Set
  End Property

  Public Property OtherA() As String
    Get
      OtherA = Me.mstrOtherA
    End Get
    Set(ByVal Value As String)
      Me.mstrOtherA = Value
    End Set
  End Property

  Public Property OtherB() As String
    Get
      OtherB = Me.mstrOtherB
    End Get
    Set(ByVal Value As String)
      Me.mstrOtherB = Value
    End Set
  End Property


  Public Property OtherC() As String
    Get
      OtherC = Me.mstrOtherC
    End Get
    Set(ByVal Value As String)
      Me.mstrOtherC = Value
    End Set
  End Property
End Class
