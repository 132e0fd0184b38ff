Option Explicit On
Option Strict On

''' <summary>
''' Marker attribute like the two below: it has no properties or constructor arguments, so only its
''' presence on a member carries meaning.
''' </summary>
Public Class DelayedWriteFunctionAttribute
    Inherits Attribute

    Public Sub New()

    End Sub

End Class

Public Class ReEvaluateFunctionAttribute
    Inherits Attribute

    Public Sub New()

    End Sub

End Class

Public Class GLMasterDetailBlockFunctionAttribute
    Inherits Attribute

    Public Sub New()

    End Sub
End Class
