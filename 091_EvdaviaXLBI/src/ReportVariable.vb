' Describes a named report variable: its calculation, short and long descriptions, and a scope
' that says where it appears. Each of these is written as an XML attribute. Scope defaults to
' hidden. The Name setter refuses any name that does not start with "@@" and throws an exception
' whose message comes from LangResource, with an English fallback.
Imports System.Xml.Serialization
Imports System.Xml
Public Class ReportVariable

    Public Enum VariableScope
        header = 1
        footer = 2
        headerandfooter = 3
        hidden = 4
    End Enum

    Private mstrName As String
    Private mstrDescription As String
    Private mstrLongDescription As String
    Private mstrCalc As String
    Private mScope As VariableScope

    Public Sub New()
        Me.Scope = VariableScope.hidden
    End Sub

    <XmlAttribute("scope")> _
    Public Property Scope() As VariableScope
        Get
            Return mScope
        End Get
        Set(ByVal Value As VariableScope)
            mScope = Value
        End Set
    End Property
    <XmlAttribute("name")> _
    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            ' Left returns at most two characters, so Nothing, "" and "@" are all rejected. For
            ' example, "@@Total" is accepted and "@Total" throws before mstrName is changed.
            If Left(Value, 2) <> "@@" Then
                Throw New System.Exception(LangResource.GetResValue("DALBENO_REPORTVARIABLE_NAME_VARIABLE_MUST_BEGIN_WITH", "Variable name must begin with @@"))
            End If
            mstrName = Value
        End Set
    End Property

    ''' <summary>
    ''' The calculation is written under the attribute name "value", not "calculation".
    ''' </summary>
    <XmlAttribute("value")> _
    Public Property Calculation() As String
        Get
            Return mstrCalc
        End Get
        Set(ByVal Value As String)
            mstrCalc = Value
        End Set
    End Property

    <XmlAttribute("description")> _
    Public Property Description() As String
        Get
            Return mstrDescription
        End Get
        Set(ByVal Value As String)
            mstrDescription = Value
        End Set
    End Property

    ''' <summary>
    ''' This is stored separately from Description.
    ''' </summary>
    <XmlAttribute("longdescription")> _
    Public Property LongDescription() As String
        Get
            Return mstrLongDescription
        End Get
        Set(ByVal Value As String)
            mstrLongDescription = Value
        End Set
    End Property

End Class
