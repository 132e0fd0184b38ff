''' <summary>
'''     Represents a Report Parameter that is part of a Report object.
''' </summary>
Public Class ReportParameter

#Region "Private Member Data"
    ''' <summary> The private members that store the property values. </summary>
    Private _Name As String
    ''' <summary>
    ''' A Nothing value omits the instructions attribute when serialized.
    ''' </summary>
    Private _Instructions As String
    ''' <summary>
    ''' Both arrays stay Nothing until set, so check them before enumerating. A parameter without
    ''' values is serialized with no values element.
    ''' </summary>
    Private _Values() As String
    Private _DisplayValues() As String
#End Region

#Region "Constructor - New"
    ''' <summary>
    '''    Constructor for the Report_Parameter object. 
    ''' </summary>
    Public Sub New()
    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Gets or sets the Name.
    ''' </summary>
    ''' <value>The Name. A string representing the Name of this parameter.</value>
    ''' <returns>The Name. A string representing the Name of this parameter.</returns>
    ''' <remarks></remarks>
    <Xml.Serialization.XmlAttribute("name")>
    Public Property Name() As String
        Get
            Return Me._Name
        End Get
        Set(ByVal value As String)
            Me._Name = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Instructions.
    ''' </summary>
    ''' <value>The Instructions. A string representing the Instructions for this parameter.</value>
    ''' <returns>The Instructions. A string representing the Instructions for this parameter.</returns>
    <Xml.Serialization.XmlAttribute("instructions")>
    Public Property Instructions() As String
        Get
            Return Me._Instructions
        End Get
        Set(ByVal value As String)
            Me._Instructions = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the Values.
    ''' </summary>
    ''' <value>The Values of the parameter.</value>
    ''' <returns>The Values of the parameter.</returns>
    <Xml.Serialization.XmlArray("values"), Xml.Serialization.XmlArrayItem("value")>
    Public Property Values() As String()
        Get
            ' Returns the stored array itself, so changes made through it change the parameter.
            Return Me._Values
        End Get
        Set(ByVal value As String())
            Me._Values = value
        End Set
    End Property

    ''' <summary>
    ''' Gets or sets the DisplayValues.
    ''' </summary>
    ''' <value>The DisplayValues of the parameter.</value>
    ''' <returns>The DisplayValues of the parameter.</returns>
    <Xml.Serialization.XmlArray("displayvalues"), Xml.Serialization.XmlArrayItem("displayvalue")>
    Public Property DisplayValues() As String()
        Get
            ' This class does not keep DisplayValues in step with Values. Their lengths and order
            ' match only if the caller sets them that way.
            Return Me._DisplayValues
        End Get
        Set(ByVal value As String())
            Me._DisplayValues = value
        End Set
    End Property

#End Region
End Class
