''' <summary>
'''     Represents a Report Custom Row Column Value.
''' </summary>
Public Class ReportCustomRowColumnValue

#Region "Private Member Data"
    ''' <summary> The private members that store the property values. </summary>
    Private mstrColumnName As String
    ''' <summary>
    ''' Left as Nothing, the value attribute is omitted when serialized.
    ''' </summary>
    Private mstrValue As String
    ''' <summary>
    ''' The enum starts at 1, so the field is set to data. Left at 0, it would match no member.
    ''' </summary>
    Private mValueType As ValueType = ValueType.data
    ''' <summary>
    ''' Defaults to False when the spanall attribute is absent.
    ''' </summary>
    Private mblnSpanAll As Boolean
#End Region

#Region "Public Enumerations"

    ''' <summary>enum..</summary>
    Public Enum ValueType
        ''' <summary>
        ''' The serializer writes member names, so renaming data or calc changes the type attribute
        ''' in stored XML and stops older definitions from reading back.
        ''' </summary>
        data = 1
        calc = 2
    End Enum

#End Region

#Region "Public Properties"
    ''' <summary>
    ''' Gets or sets the Type.
    ''' </summary>
    ''' <value>The Type.</value>
    ''' <returns>The Type.</returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlAttribute("type")>
    Public Property Type() As ValueType
        Get
            Return Me.mValueType
        End Get
        Set(ByVal value As ValueType)
            Me.mValueType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the ColumnName.
    ''' </summary>
    ''' <value>The ColumnName.</value>
    ''' <returns>The ColumnName.</returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlAttribute("name")>
    Public Property ColumnName() As String
        Get
            Return Me.mstrColumnName
        End Get
        Set(ByVal value As String)
            Me.mstrColumnName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Value.
    ''' </summary>
    ''' <value>The Value.</value>
    ''' <returns>The Value.</returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlAttribute("value")>
    Public Property Value() As String
        Get
            Return Me.mstrValue
        End Get
        Set(ByVal value As String)
            Me.mstrValue = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the value that states whether this column is to be expanded to span all columns or not.
    ''' </summary>
    ''' <value>True or False.</value>
    ''' <returns>True or False.</returns>
    <Xml.Serialization.XmlAttribute("spanall")>
    Public Property SpanAll() As Boolean
        Get
            Return Me.mblnSpanAll
        End Get
        Set(ByVal value As Boolean)
            Me.mblnSpanAll = value
        End Set
    End Property

#End Region
End Class
