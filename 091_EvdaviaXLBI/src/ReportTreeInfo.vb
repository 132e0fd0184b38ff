' Holds a report tree's column settings (match-rule column, simple value filter column, account
' description column and extra design-mode display columns) and keeps them as XML inside a
' workbook's custom XML parts. The workbook constructor asks modXLBI for the part tagged with this
' class's fixed identifier and, if one exists, loads the settings from it. Save serializes the
' current state, deletes any earlier part and adds a fresh one. Save works only through the
' workbook reference a constructor stored, so the parameterless constructor only serves
' XmlSerializer.
Imports System.Xml.Serialization
Imports System.Xml
<XmlRoot("reporttreeinfo")> _
Public Class ReportTreeInfo

    Private mstrColumnToDescribeAccount As String
    Private mstrColumnToApplyMatchRuleTo As String
    Private marrOtherDisplayColumnsInDesignMode() As String
    Private mstrColumnToSimpleFilterForValue As String
    ''' <summary>
    ''' This value is written as the id attribute and is the key used to find this object's custom
    ''' XML part.
    ''' </summary>
    Protected Friend Const REPORTTREEINFO_IDENTIFIER As String = "eedf42cb-2920-4820-9b7f-3602373a89db"
    Private mobjWB As Object

    ''' <summary>
    ''' The getter always returns the constant and the setter discards its input, so neither
    ''' deserialization nor LoadFromString can change the id.
    ''' </summary>
    <XmlAttribute("id")> _
    Public Property ID() As String
        Get
            Return REPORTTREEINFO_IDENTIFIER
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    <XmlAttribute("columntoapplymatchruleto")> _
    Public Property ColumnToApplyMatchRuleTo() As String
        Get
            Return mstrColumnToApplyMatchRuleTo
        End Get
        Set(ByVal Value As String)
            mstrColumnToApplyMatchRuleTo = Value
        End Set
    End Property
    <XmlAttribute("ColumnToDescribeAccount")> _
    Public Property ColumnToDescribeAccount() As String
        Get
            Return mstrColumnToDescribeAccount
        End Get
        Set(ByVal Value As String)
            mstrColumnToDescribeAccount = Value
        End Set
    End Property

    ''' <summary>
    ''' This is written as an otherdisplaycolumns element with one otherdisplaycolumn child per
    ''' entry, unlike the other settings, which are attributes.
    ''' </summary>
    <XmlArray("otherdisplaycolumns"), XmlArrayItem("otherdisplaycolumn")> _
    Public Property OtherDisplayColumnsInDesignMode() As String()
        Get
            Return marrOtherDisplayColumnsInDesignMode
        End Get
        Set(ByVal Value As String())
            marrOtherDisplayColumnsInDesignMode = Value
        End Set
    End Property

    <XmlAttribute("columntosimplefilterforvalue")> _
    Public Property ColumnToSimpleFilterForValue() As String
        Get
            Return mstrColumnToSimpleFilterForValue
        End Get
        Set(ByVal Value As String)
            mstrColumnToSimpleFilterForValue = Value
        End Set
    End Property

    Public Sub New()

    End Sub

    ''' <summary>
    ''' When the workbook has no matching part, every setting stays Nothing. The workbook is
    ''' late-bound, so its members are checked only at run time.
    ''' </summary>
    Public Sub New(ByVal workBook As Object)
        Dim objCPX As Object
        objCPX = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(workBook, Me.ID)
        If Not objCPX Is Nothing Then
            Me.LoadFromString(objCPX.XML)
        End If
        mobjWB = workBook
    End Sub

    Public Sub New(ByVal workBook As Object, ByVal ColumnToApplyMatchRuleTo As String, ByVal ColumnToSimpleFilterForValue As String, ByVal OtherDisplayColumnsInDesignMode() As String, ByVal ColumnToDescribeAccount As String)
        Me.ColumnToApplyMatchRuleTo = ColumnToApplyMatchRuleTo
        Me.ColumnToSimpleFilterForValue = ColumnToSimpleFilterForValue
        Me.OtherDisplayColumnsInDesignMode = OtherDisplayColumnsInDesignMode
        Me.ColumnToDescribeAccount = ColumnToDescribeAccount
        mobjWB = workBook
    End Sub
    Private Sub LoadFromString(ByVal xmlString As String)
        ' XmlSerializer builds a new object instead of filling an existing one, so the XML goes
        ' into a temporary instance and each property is then copied onto Me.
        Dim objSerializer As New XmlSerializer(Me.GetType())
        Dim objReader As New System.IO.StringReader(xmlString)
        Dim objRTI As ReportTreeInfo
        objRTI = CType(objSerializer.Deserialize(objReader), ReportTreeInfo)
        objReader.Close()

        Me.ID = objRTI.ID
        Me.ColumnToApplyMatchRuleTo = objRTI.ColumnToApplyMatchRuleTo
        Me.ColumnToSimpleFilterForValue = objRTI.ColumnToSimpleFilterForValue
        Me.OtherDisplayColumnsInDesignMode = objRTI.OtherDisplayColumnsInDesignMode
        Me.ColumnToDescribeAccount = objRTI.ColumnToDescribeAccount
    End Sub
    ''' <summary>
    ''' The new XML is built before the old part is deleted. Removing the old part keeps later
    ''' lookups by the identifier from finding stale data next to the new part.
    ''' </summary>
    Public Sub Save()
        Dim objSerializer As New XmlSerializer(Me.GetType())
        Dim objWriter As New System.IO.StringWriter()
        Dim objCPX As Object

        objCPX = modXLBI.GetCustomXMLPartForSerialisedXLBIObject(mobjWB, Me.ID)
        objSerializer.Serialize(objWriter, Me)

        If Not objCPX Is Nothing Then
            objCPX.Delete()
        End If

        ' CustomXMLParts is reached late-bound on the stored workbook.
        mobjWB.CustomXMLParts.Add(objWriter.ToString)
        objWriter.Close()
    End Sub
End Class
Public Class NoXMLReportInfoException : Inherits Exception
    Public Sub New()
        MyBase.New()
    End Sub
End Class
