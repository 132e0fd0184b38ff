''' <summary>
''' Form class with no members of its own in this code.
''' </summary>
Public Class FmLoading

End Class
