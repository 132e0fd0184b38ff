''' <summary>
'''     Represents a Report Region Cell as part of a Report Region object.
''' </summary>
Public Class ReportRegionCell

#Region "Private Member Data"
    ''' <summary> The private members that store the property values. </summary>
    Private mobjStyleInfo As StyleInfo
    ''' <summary>
    ''' This field is not initialised, so a new cell has ValueType 0, which is no CellValueType
    ''' member, until it is set or Clear runs.
    ''' </summary>
    Private mValueType As CellValueType
    Private mstrValue As String 'content of cell
    Private mlngColumnSpan As Long
#End Region

#Region "Public Enumerations"

    ''' <summary>enum..</summary>
    Public Enum CellValueType
        ''' <summary>
        ''' Members start at 1 and are written by name in the type attribute, so renaming one
        ''' changes the stored XML.
        ''' </summary>
        Blank = 1
        Text = 2
        DataField = 3
        Calc = 4
    End Enum
#End Region

#Region "Constructor - New"

    ''' <summary>
    ''' Constructor for the ReportRegionCell object.
    ''' </summary>
    Public Sub New()
        ' The deserializer runs this constructor, so a stored cell without a columnspan attribute
        ' keeps a span of 1.
        ColumnSpan = 1
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the Cell Column Span width.
    ''' </summary>
    ''' <value>The Column Span width of the Cell.</value>
    ''' <returns>The Column Span Width of the Cell.</returns>
    <Xml.Serialization.XmlAttribute("columnspan")>
    Public Property ColumnSpan() As Long
        Get
            Return mlngColumnSpan
        End Get
        Set(ByVal value As Long)
            mlngColumnSpan = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Value Type.
    ''' </summary>
    ''' <value>The Value Type. <seealso cref="CellValueType"/></value>
    ''' <returns>The Value Type. <seealso cref="CellValueType"/></returns>
    <Xml.Serialization.XmlAttribute("type")>
    Public Property ValueType() As CellValueType
        Get
            Return mValueType
        End Get
        Set(ByVal value As CellValueType)
            mValueType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Value of this cell.
    ''' </summary>
    ''' <value>The Value of the Cell. Could be a string - if ValueType = CellValueType.Text - or could be a DataField name - if ValueType = CellValueType.Datafield.</value>
    ''' <returns>The Value of the Cell.</returns>
    <Xml.Serialization.XmlAttribute("value")>
    Public Property Value() As String
        Get
            Return mstrValue
        End Get
        Set(ByVal value As String)
            mstrValue = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Style of the Cell.
    ''' </summary>
    ''' <value>The Style of the Cell. <seealso cref="StyleInfo"/></value>
    ''' <returns>The Style of the Cell. <seealso cref="StyleInfo"/></returns>
    <Xml.Serialization.XmlElement("style")>
    Public Property Style() As StyleInfo
        Get
            Return mobjStyleInfo
        End Get
        Set(ByVal value As StyleInfo)
            mobjStyleInfo = value
        End Set
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' Clears this instance.
    ''' </summary>
    Public Sub Clear()
        ' Clear keeps Style and ColumnSpan. Value becomes an empty string rather than Nothing, so
        ' the value attribute is still written.
        Value = ""
        ValueType = CellValueType.Blank
    End Sub

#End Region

End Class
