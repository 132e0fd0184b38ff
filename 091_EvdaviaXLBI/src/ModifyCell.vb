' Describes one cell change as four strings: which column to update and the value to set, plus a
' column and a value that pick the matching rows.
Imports System
Imports System.Xml.Serialization

Public Class ModifyCell

    ''' <summary>
    ''' Each property only wraps its private field, with no checks, so Nothing or empty values are
    ''' stored as given.
    ''' </summary>
    Private mstrUPDATEColumnName As String
    ''' <summary>
    ''' The XmlAttribute names make each property serialize as a lowercase attribute, so renaming a
    ''' property keeps the XML format but changing an attribute name breaks existing files.
    ''' </summary>
    <System.Xml.Serialization.XmlAttribute("updatecolumnname")> _
    Public Property UPDATEColumnName() As String
        Get
            Return mstrUPDATEColumnName
        End Get
        Set(value As String)
            mstrUPDATEColumnName = value
        End Set
    End Property

    Private mstrSETValue As String
    <System.Xml.Serialization.XmlAttribute("setvalue")> _
    Public Property SETValue() As String
        Get
            Return mstrSETValue
        End Get
        Set(value As String)
            mstrSETValue = value
        End Set
    End Property

    Private mstrWHEREColumnName As String
    <System.Xml.Serialization.XmlAttribute("wherecolumnname")> _
    Public Property WHEREColumnName() As String
        Get
            Return mstrWHEREColumnName
        End Get
        Set(value As String)
            mstrWHEREColumnName = value
        End Set
    End Property

    Private mstrWHEREColumnValue As String
    <System.Xml.Serialization.XmlAttribute("wherecolumnvalue")> _
    Public Property WHEREColumnValue() As String
        Get
            Return mstrWHEREColumnValue
        End Get
        Set(value As String)
            mstrWHEREColumnValue = value
        End Set
    End Property

End Class
