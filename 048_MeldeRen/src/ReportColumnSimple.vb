''' <summary>
''' Holds one report column's name and a type that marks it as a normal column or a spacer. The
''' constructor sets both through the public properties, which read and write two private fields
''' with no checks.
''' </summary>
Public Class ReportColumnSimple
    Public Enum eReportColumnSimpleType
        Normal = 0
        Spacer = 1
    End Enum

    Private gStrName As String
    Private gEnumType As eReportColumnSimpleType

    Public Property Name() As String
        Get
            Return gStrName
        End Get
        Set(value As String)
            gStrName = value
        End Set
    End Property

    Public Property Type() As eReportColumnSimpleType
        Get
            Return gEnumType
        End Get
        Set(value As eReportColumnSimpleType)
            gEnumType = value
        End Set
    End Property

    Public Sub New(Name As String, Type As eReportColumnSimpleType)
        Me.Name = Name
        Me.Type = Type
    End Sub


End Class
