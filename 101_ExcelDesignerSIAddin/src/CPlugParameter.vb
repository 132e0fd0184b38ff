''' <summary>
''' Definition of a plugin parameter
''' </summary>
''' <remarks></remarks>
Public Class CPlugParameter

    ''' <summary>
    ''' This is a plain holder. No setter validates or converts its value, so consumers must
    ''' handle Nothing and mismatched types.
    ''' </summary>
    Private mstrName As String
    Private mstrDesc As String
    Private mstrLongDesc As String
    ''' <summary>
    ''' Any Integer is accepted. Nothing here ties the value to a known list of data types.
    ''' </summary>
    Private mlngDataType As Integer
    ''' <summary>
    ''' The default and example are held as Object, so numbers, dates, strings or Nothing are
    ''' kept unchanged whatever DataType says.
    ''' </summary>
    Private mstrDefault As Object
    Private mstrExample As Object

    ''' <summary>
    ''' Parameter name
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
    ''' Short description, tooltip text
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
    ''' Long description of parameter
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property LongDescription() As String
        Get
            LongDescription = mstrLongDesc
        End Get
        Set(ByVal Value As String)
            mstrLongDesc = Value
        End Set
    End Property

    ''' <summary>
    ''' Default value to use if no value is supplied
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property [Default]() As Object
        Get
            [Default] = mstrDefault
        End Get
        Set(ByVal Value As Object)
            mstrDefault = Value
        End Set
    End Property

    ''' <summary>
    ''' An example value of the parameter to use
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property Example() As Object
        Get
            Example = mstrExample
        End Get
        Set(ByVal Value As Object)
            mstrExample = Value
        End Set
    End Property

    ''' <summary>
    ''' The parameter data type
    ''' </summary>
    ''' <value></value>
    ''' <remarks></remarks>
    Public Property DataType() As Integer
        Get
            DataType = mlngDataType
        End Get
        Set(ByVal Value As Integer)
            mlngDataType = Value
        End Set
    End Property

End Class
