Namespace PLSERIAL
''' <summary>
''' Declares no members, so its instances carry no state or behaviour.
''' </summary>
Public Class PLCommunityType

End Class
End Namespace
