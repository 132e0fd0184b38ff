''' <summary>
''' Plain data holder with four public fields and no behavior.
''' </summary>
Public Class CGenericChildDescriber
    Public RefreshSQL As String
    Public TypeKey As String
    Public TypeName_Renamed As String
    Public EditsCollection As Collection
End Class
