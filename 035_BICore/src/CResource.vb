Option Strict Off
Option Explicit On

''' <summary>
''' One localised string of a resource file: its object type, key and text.
''' </summary>
Friend Class CResource
    Public ObjectID As String
    Public Key As String
    Public Value As String
End Class
