''' <summary>
''' Represents a Report Column Object.
''' </summary>
Public Class ReportColumn

    ''' <summary>enum..</summary>
    Public Enum ReportColumnType
        normal = 1
        spacer = 2
        ' The names the report designer's wizard uses
        RegularColumn = normal
        rctNormal = normal
        Text = normal
        SpacerColumn = spacer
        rctSpacer = spacer
    End Enum

#Region "Private Member Data"
    ''' <summary> The private members that store the property values. </summary>
    Private mstrName As String
    Private mstrDisplayName As String
    ''' <summary>
    ''' Width is kept as text and is not validated here.
    ''' </summary>
    Private mstrWidth As String
    Private mColumnType As ReportColumnType
    Private mstrDisplayStyle As String
    Private mobjDisplayStyle As StyleInfo
    Private mstrCustomNumberFormat As String
#End Region

#Region "Constructor - New"

    ''' <summary>
    ''' Constructor for the ReportColumn object.
    ''' </summary>
    Public Sub New()
        ' Enum members start at 1, so the default 0 would be no valid type. New columns therefore
        ' start as normal.
        mColumnType = ReportColumnType.normal
    End Sub

    ''' <summary>
    ''' Constructor for the ReportColumn object. 
    ''' </summary>
    ''' <param name="xelToParseFrom">Report Column node to parse from.</param>
    Public Sub New(xelToParseFrom As XElement)
        ' Only type, name and displayname are read here. Width, displaystyle and
        ' customnumberformat stay Nothing.
        ParseData(xelToParseFrom)
    End Sub

    ''' <summary>
    ''' Parses the data.
    ''' </summary>
    ''' <param name="xel">The XEL.</param>
    Private Sub ParseData(xel As XElement)
        ' Type starts as normal, so a missing type attribute means normal, subject to the name
        ' check below.
        Type = ReportColumnType.normal
        If xel.Attribute("type") IsNot Nothing Then
            ' Any casing of spacer counts. Every other type value means normal.
            If xel.Attribute("type").Value.ToUpper = "SPACER" Then
                Type = ReportColumnType.spacer
            Else
                Type = ReportColumnType.normal
            End If
        End If
        ' A column is normal only when it has a name and is not marked spacer. A column with no
        ' name becomes a spacer even if its type says normal. A column named Qty with type SPACER
        ' gives a spacer whose Name stays Nothing.
        If xel.Attribute("name") IsNot Nothing And Not Type = ReportColumnType.spacer Then
            Name = xel.Attribute("name").Value
            Type = ReportColumnType.normal
        Else
            Type = ReportColumnType.spacer
        End If
        If xel.Attribute("displayname") IsNot Nothing Then
            DisplayName = xel.Attribute("displayname").Value
        End If
        ' The style is built from the same element. DisplayStyle is not serialized, so only
        ' DisplayStyleString reaches stored XML.
        DisplayStyle = New StyleInfo(xel)
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the Type.
    ''' </summary>
    ''' <value>The Type.</value>
    ''' <returns>The Type.</returns>
    <Xml.Serialization.XmlAttribute("type")>
    Public Property Type() As ReportColumnType
        Get
            Return mColumnType
        End Get
        Set(ByVal value As ReportColumnType)
            mColumnType = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Name.
    ''' </summary>
    ''' <value>The Name.</value>
    ''' <returns>The Name.</returns>
    <Xml.Serialization.XmlAttribute("name")>
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal value As String)
            mstrName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the DisplayName of the column.
    ''' </summary>
    ''' <value>The Display Name.</value>
    ''' <returns>The Display Name.</returns>
    <Xml.Serialization.XmlAttribute("displayname")>
    Public Property DisplayName() As String
        Get
            Return Me.mstrDisplayName
        End Get
        Set(ByVal value As String)
            mstrDisplayName = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Width of the column.
    ''' </summary>
    ''' <value>The Width.</value>
    ''' <returns>The Width.</returns>
    <Xml.Serialization.XmlAttribute("width")>
    Public Property Width() As String
        Get
            Return Me.mstrWidth
        End Get
        Set(ByVal value As String)
            mstrWidth = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Style name that represents the Style for this column.
    ''' </summary>
    ''' <value>The Style name.</value>
    ''' <returns>The Style name.</returns>
    <Xml.Serialization.XmlAttribute("displaystyle")>
    Public Property DisplayStyleString() As String
        Get
            Return mstrDisplayStyle
        End Get
        Set(ByVal value As String)
            mstrDisplayStyle = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the custom number format code for this column.
    ''' </summary>
    ''' <value>The custom number format code.</value>
    ''' <returns>The custom number format code.</returns>
    <Xml.Serialization.XmlAttribute("customnumberformat")>
    Public Property CustomNumberFormat() As String
        Get
            Return Me.mstrCustomNumberFormat
        End Get
        Set(ByVal value As String)
            Me.mstrCustomNumberFormat = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Style that represents the display style for this column.
    ''' </summary>
    ''' <value>The Style <seealso cref="StyleInfo"/>.</value>
    ''' <returns>The Style<seealso cref="StyleInfo"/>.</returns>
    <Xml.Serialization.XmlIgnore()>
    Public Property DisplayStyle() As StyleInfo
        Get
            Return mobjDisplayStyle
        End Get
        Set(ByVal value As StyleInfo)
            mobjDisplayStyle = value
        End Set
    End Property

#End Region

End Class
