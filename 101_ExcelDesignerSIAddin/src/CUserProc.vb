''' <summary>
''' User proc definition
''' </summary>
''' <remarks></remarks>
Public Class CUserProc

    ''' <summary>
    ''' Parameters are kept in the order they were added and are keyed by name. Parameter reads
    ''' them only by 1-based position in that order.
    ''' </summary>
    Private mstrName As String
    Private mstrDesc As String
    ''' <summary>
    ''' This stays Nothing until the first AddParameter call. Parameter and ParameterCount both
    ''' test for Nothing rather than assume an empty collection.
    ''' </summary>
    Private mclnParameters As Collection
    Private mstrInstructions As String
    Private mstrUseWhen As String
    Private mstrOtherA As String
    Private mstrOtherB As String
    Private mstrOtherC As String

    ''' <summary>
    ''' Function name
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Name() As String
        Get
            Name = mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    ''' <summary>
    ''' Description, ToolTip for the function
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Description() As String
        Get
            Description = mstrDesc
        End Get
        Set(ByVal Value As String)
            mstrDesc = Value
        End Set
    End Property

    ''' <summary>
    ''' Parameter for this index
    ''' </summary>
    ''' <param name="Index">An index or string</param>
    ''' <value></value>
    ''' <returns>A CPlugin Parameter object</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Parameter(ByVal Index As Integer) As CPlugParameter
        Get
            ' Before any parameter is added, every index returns Nothing. After that, an index
            ' outside 1 to ParameterCount throws from the Collection.
            If mclnParameters Is Nothing Then
                Parameter = Nothing
            Else
                Parameter = mclnParameters.Item(Index)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Number of parameters
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public ReadOnly Property ParameterCount() As Integer
        Get
            ' A proc that never had AddParameter called reports 0, the same as one with an
            ' empty list.
            If mclnParameters Is Nothing Then
                ParameterCount = 0
            Else
                ParameterCount = mclnParameters.Count
            End If
        End Get
    End Property

    ''' <summary>
    ''' Instructions for use of the function
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Instructions() As String
        Get
            Instructions = mstrInstructions
        End Get
        Set(ByVal Value As String)
            mstrInstructions = Value
        End Set
    End Property

    ''' <summary>
    ''' Usage notes for the function
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property UseWhen() As String
        Get
            UseWhen = mstrUseWhen
        End Get
        Set(ByVal Value As String)
            mstrUseWhen = Value
        End Set
    End Property

    ''' <summary>
    ''' Other field, assigned to Instructions by ExcelDesigner
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property OtherA() As String
        Get
            OtherA = mstrOtherA
        End Get
        Set(ByVal Value As String)
            mstrOtherA = Value
        End Set
    End Property

    ''' <summary>
    ''' Other field, assigned to UseWhen by ExcelDesigner
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property OtherB() As String
        Get
            OtherB = mstrOtherB
        End Get
        Set(ByVal Value As String)
            mstrOtherB = Value
        End Set
    End Property

    ''' <summary>
    ''' Other field, assigned to LogicDescription by ExcelDesigner
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property OtherC() As String
        Get
            OtherC = mstrOtherC
        End Get
        Set(ByVal Value As String)
            mstrOtherC = Value
        End Set
    End Property

    ''' <summary>
    ''' Add a parameter to the function
    ''' </summary>
    ''' <param name="Name">Name of the parameter</param>
    ''' <param name="Description">Parameter instructions</param>
    ''' <param name="DataType">Datatype as per xlLongLong, xlDate etc</param>
    ''' <param name="LongDesc">The Long description 'Enter the account name that you wish to use..'</param>
    ''' <param name="DefaultValue">The default value for the function</param>
    ''' <param name="Example">An example value</param>
    ''' <remarks></remarks>
    Public Sub AddParameter(ByVal Name As String, ByVal Description As String, _
        ByVal DataType As Integer, ByVal LongDesc As String, _
        ByVal DefaultValue As Object, ByVal Example As Object)

        ' The collection is created on first use, so procs without parameters never allocate
        ' one.
        If mclnParameters Is Nothing Then
            mclnParameters = New Collection
        End If

        Dim objParam As New CPlugParameter

        'populate Parameter object
        objParam.Name = Name
        objParam.Description = Description
        objParam.DataType = DataType
        objParam.LongDescription = LongDesc
        ' DefaultValue and Example are stored as given, with no check against DataType.
        objParam.Default = DefaultValue
        objParam.Example = Example

        ' The parameter name is the key. A duplicate name, ignoring case, throws here and the
        ' new parameter is not stored.
        mclnParameters.Add(objParam, objParam.Name)
        objParam = Nothing
    End Sub

End Class
