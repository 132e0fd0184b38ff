''' <summary>
''' Holds one core-property tag name and a cached value. Reading Value raises ValueGet so the owner
''' can refresh the cache through SetReadValue. Writing raises ValueSet without storing anything
''' locally.
''' </summary>
Public Class BuiltinDocumentProperty
    Public Event ValueSet(elementTagName As String, value As String)
    Public Event ValueGet(elementTagName As String)
    Private mstrValue As String
    Private mstrElementTagName As String

    Friend Sub New(elementTagName As String)
        mstrElementTagName = elementTagName
    End Sub

    Friend Sub SetReadValue(val As String)
        mstrValue = val
    End Sub
    Public Property Value() As String
        Get
            RaiseEvent ValueGet(mstrElementTagName)
            Return mstrValue
        End Get
        Set(value As String)
            RaiseEvent ValueSet(mstrElementTagName, value)
        End Set
    End Property
End Class
