''' <summary>
''' Builds a CData on the given connection string and returns GetSeekString's result for the object
''' type and ID.
''' </summary>
Public Class CSeekBrowse

    Public Function SeekString(ByVal DataConn As String, ByVal ObjectType As String, ByVal ID As Integer) As String
        Dim Data As New CData
        Data.ConnectionString = DataConn

        SeekString = GetSeekString(ObjectType, ID, Data)
        Data = Nothing

    End Function

End Class
