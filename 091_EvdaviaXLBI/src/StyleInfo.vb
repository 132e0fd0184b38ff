''' <summary>
''' Holds one cell style as strings for border, font, text and back colour, alignment, number format
''' and width, and XmlSerializer maps each one to an attribute of the same lower-case name. An
''' instance can be built empty, read from an XElement carrying those attributes, or derived from a
''' StyleInfoDetail. The StyleInfoDetail path flattens font and border settings into
''' semicolon-separated key:value lists, writes the back colour as #RRGGBB through
''' GetByteAsHexString, and converts the alignments to enum names. It does not set Color, Format or
''' Width.
''' </summary>
Public Class StyleInfo


    Private mstrBorder As String
    Private mstrFont As String
    Private mstrColor As String
    Private mstrBackColor As String
    Private mstrHAlign As String
    Private mstrVAlign As String
    Private mstrFormat As String
    Private mstrWidth As String

    ''' <summary>
    ''' Each property only reads and writes its backing field. The XmlAttribute name is also the
    ''' attribute name that ParseStyleInfo reads.
    ''' </summary>
    <Xml.Serialization.XmlAttribute("border")>
    Public Property Border() As String

        Get
            Return mstrBorder
        End Get

        Set(ByVal value As String)
            mstrBorder = value
        End Set

    End Property

    <Xml.Serialization.XmlAttribute("font")>
    Public Property Font() As String

        Get
            Return mstrFont
        End Get

        Set(ByVal value As String)
            mstrFont = value
        End Set

    End Property

    <Xml.Serialization.XmlAttribute("color")>
    Public Property Color() As String

        Get
            Return mstrColor
        End Get

        Set(ByVal value As String)
            mstrColor = value
        End Set

    End Property

    <Xml.Serialization.XmlAttribute("backcolor")>
    Public Property BackColor() As String

        Get
            Return mstrBackColor
        End Get

        Set(ByVal value As String)
            mstrBackColor = value
        End Set

    End Property


    <Xml.Serialization.XmlAttribute("halign")>
    Public Property HAlign() As String

        Get
            Return mstrHAlign
        End Get

        Set(ByVal value As String)
            mstrHAlign = value
        End Set

    End Property


    <Xml.Serialization.XmlAttribute("valign")>
    Public Property VAlign() As String

        Get
            Return mstrVAlign
        End Get

        Set(ByVal value As String)
            mstrVAlign = value
        End Set

    End Property


    <Xml.Serialization.XmlAttribute("format")>
    Public Property Format() As String

        Get
            Return mstrFormat
        End Get

        Set(ByVal value As String)
            mstrFormat = value
        End Set

    End Property


    <Xml.Serialization.XmlAttribute("width")>
    Public Property Width() As String

        Get
            Return mstrWidth
        End Get

        Set(ByVal value As String)
            mstrWidth = value
        End Set

    End Property


    ''' <summary>
    ''' XmlSerializer needs this parameterless constructor to create the object when deserializing.
    ''' All properties start as Nothing.
    ''' </summary>
    Public Sub New()


    End Sub


    ''' <summary>
    ''' Reads attributes under the same names the XmlAttribute declarations use, so serialized
    ''' output can be read back through this constructor.
    ''' </summary>
    Public Sub New(ByVal xelToParseStyleInfoFrom As Xml.Linq.XElement)

        ParseStyleInfo(xelToParseStyleInfoFrom)

    End Sub


    Public Sub New(ByVal styleInfoDetailToParseInfoFrom As Definitions.StyleInfoDetail)

        ParseStyleInfoFromStyleInfoDetail(styleInfoDetailToParseInfoFrom)

    End Sub

    Private Sub ParseStyleInfoFromStyleInfoDetail(ByVal styleInfoDetailToParseInfoFrom As Definitions.StyleInfoDetail)
        ' Each builder string adds a ';' before every part except the first, giving for example
        ' name:Arial;size:10;fontstyle:Bold.
        Dim bName As String = ""
        Dim bBorder As String = ""
        Dim bBackColor As String = ""
        Dim txthAlign As String = ""
        Dim txtvAlign As String = ""

        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.FontFamily) Then
            bName = bName & IIf(bName = "", "", ";") & "name:" & styleInfoDetailToParseInfoFrom.FontFamily
        End If
        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.FontSize) Then
            bName = bName & IIf(bName = "", "", ";") & "size:" & styleInfoDetailToParseInfoFrom.FontSize
        End If
        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.FontStyle) Then
            bName = bName & IIf(bName = "", "", ";") & "fontstyle:" & System.Enum.GetName(GetType(System.Drawing.FontStyle), styleInfoDetailToParseInfoFrom.FontStyle)
        End If
        ' Font stays Nothing when no font part is set, so the serializer omits the attribute
        ' rather than writing an empty one.
        Me.Font = IIf(bName = "", Nothing, bName)

        ' Border parts are written in left, right, top, bottom order, each as a Border enum name,
        ' such as leftweight:<name>;topweight:<name>.
        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.LeftBorder) Then
            bBorder = bBorder & IIf(bBorder = "", "", ";") & "leftweight:" & System.Enum.GetName(GetType(Definitions.StyleInfoDetail.Border), styleInfoDetailToParseInfoFrom.LeftBorder)
        End If

        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.RightBorder) Then
            bBorder = bBorder & IIf(bBorder = "", "", ";") & "rightweight:" & System.Enum.GetName(GetType(Definitions.StyleInfoDetail.Border), styleInfoDetailToParseInfoFrom.RightBorder)
        End If

        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.TopBorder) Then
            bBorder = bBorder & IIf(bBorder = "", "", ";") & "topweight:" & System.Enum.GetName(GetType(Definitions.StyleInfoDetail.Border), styleInfoDetailToParseInfoFrom.TopBorder)
        End If

        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.BottomBorder) Then
            bBorder = bBorder & IIf(bBorder = "", "", ";") & "bottomweight:" & System.Enum.GetName(GetType(Definitions.StyleInfoDetail.Border), styleInfoDetailToParseInfoFrom.BottomBorder)
        End If

        Me.Border = IIf(bBorder = "", Nothing, bBorder)

        ' Each colour channel becomes two upper-case hex digits, so R=255, G=8, B=0 gives #FF0800.
        If Not String.IsNullOrEmpty(styleInfoDetailToParseInfoFrom.BackColor.ToString) Then
            bBackColor &= ("#" & GetByteAsHexString(styleInfoDetailToParseInfoFrom.BackColor.R) & GetByteAsHexString(styleInfoDetailToParseInfoFrom.BackColor.G) & GetByteAsHexString(styleInfoDetailToParseInfoFrom.BackColor.B))
        End If
        ' Unlike Font and Border, BackColor, HAlign and VAlign are set to an empty string rather
        ' than Nothing when there is no value.
        Me.BackColor = bBackColor

        ' Only a nullable alignment that has a value is converted to its HAlign enum name.
        If styleInfoDetailToParseInfoFrom.TextHAlign.HasValue Then
            txthAlign = System.Enum.GetName(GetType(Definitions.StyleInfoDetail.HAlign), styleInfoDetailToParseInfoFrom.TextHAlign)
        End If
        Me.HAlign = txthAlign


        If styleInfoDetailToParseInfoFrom.TextVAlign.HasValue Then
            txtvAlign = System.Enum.GetName(GetType(Definitions.StyleInfoDetail.VAlign), styleInfoDetailToParseInfoFrom.TextVAlign)
        End If
        Me.VAlign = txtvAlign

    End Sub

    ''' <summary>
    ''' Copies only the attributes that exist on the element, matched by exact lower-case name with
    ''' no namespace. Properties whose attribute is missing keep their current value.
    ''' </summary>
    Private Sub ParseStyleInfo(ByVal xel As Xml.Linq.XElement)

        If xel.Attribute("format") IsNot Nothing Then
            Me.Format = xel.Attribute("format").Value
        End If

        If xel.Attribute("font") IsNot Nothing Then
            Me.Font = xel.Attribute("font").Value
        End If

        If xel.Attribute("border") IsNot Nothing Then
            Me.Border = xel.Attribute("border").Value
        End If

        If xel.Attribute("width") IsNot Nothing Then
            Me.Width = xel.Attribute("width").Value
        End If

        If xel.Attribute("backcolor") IsNot Nothing Then
            Me.BackColor = xel.Attribute("backcolor").Value
        End If

        If xel.Attribute("halign") IsNot Nothing Then
            Me.HAlign = xel.Attribute("halign").Value
        End If

        If xel.Attribute("valign") IsNot Nothing Then
            Me.VAlign = xel.Attribute("valign").Value
        End If


    End Sub

    ''' <summary>
    ''' Hex gives upper-case digits with no leading zero, so a single-digit result is padded: 10
    ''' becomes A and then 0A, while 255 stays FF.
    ''' </summary>
    Private Function GetByteAsHexString(ByVal byt As Byte) As String

        Dim strHexString As String = Hex(byt)

        If (strHexString.Length = 1) Then

            strHexString = "0" & strHexString

        End If

        Return strHexString

    End Function

End Class
