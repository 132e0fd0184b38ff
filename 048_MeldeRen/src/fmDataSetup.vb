''' <summary>
''' Declares the class with no members in its body.
''' </summary>
Public Class fmDataSetup

End Class
