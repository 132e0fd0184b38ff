' Offers read helpers over CGroup data and the upload folder setting. Each call builds fresh
' CGroup, CSAASReport or CConfiguration objects, so nothing is kept between calls.
' GetSolutionConnectionType walks a group's children and reaches a report's connection type
' through its container.
Imports System.Data
Public Class CSAASManager
    Public Function GetSolutionTypes() As DataSet
        Dim loSolutionTypes As New CGroup
        loSolutionTypes.CastBrowsable.Refresh()
        Return loSolutionTypes.Data
    End Function

    Public Function GetReports() As DataSet
        Dim loReports As New CGroup
        loReports.CastBrowsable.Refresh()
        ' Refreshes the group view first and then its Children. It returns the children's Data
        ' through CastMe.
        With loReports.CastBrowsable.Children
            .Refresh()
            Return .CastMe().Data
        End With
    End Function

    Public Function GetSolutionConnectionType(ByVal solutionID As Long) As CSAASConnectionType
        Dim loSolutionTypes As CGroup
        Dim loReports As CSAASReport
        Dim loConnectionType As CSAASConnectionType = Nothing

        loSolutionTypes = New CGroup
        loSolutionTypes.CastBrowsable.Refresh()
        ' Returns Nothing unless SSeek finds solutionID. When it is found, the children are tied
        ' to this group before they are refreshed.
        If loSolutionTypes.CastBrowsable.SSeek(solutionID) Then
            loSolutionTypes.CastBrowsable.Children.Parent = loSolutionTypes
            loSolutionTypes.CastBrowsable.Children.Refresh()
            If Not loSolutionTypes.CastBrowsable.Children.NoData Then
                While Not loSolutionTypes.CastBrowsable.Children.EOF
                    ' Every matching row overwrites the result, so the last match wins. Example:
                    ' rows with gd_group_id 5, 5 and 7 and a solutionID of 5 return the second
                    ' row's connection type.
                    If loSolutionTypes.CastBrowsable.Children.raw_data("gd_group_id") = solutionID Then
                        loReports = New CSAASReport()
                        loReports.GetByID(loSolutionTypes.CastBrowsable.Children.ID)
                        loConnectionType = loReports.ReportContainer.ContainerConnection.ConnectionType
                    End If
                    loSolutionTypes.CastBrowsable.Children.MoveNext()
                End While
            End If
        End If
        loSolutionTypes = Nothing
        Return loConnectionType
    End Function

    Public ReadOnly Property GetUploadDataPath() As String
        Get
            Dim loConfig As CConfiguration
            loConfig = New CConfiguration
            ' A new CConfiguration is created on each read; nothing is cached here.
            Return loConfig.UploadDataFolder
        End Get
    End Property

End Class
