''' <summary>
''' Shows the stored-procedure picker form modally and returns the call syntax the user built. The
''' constructor replaces the shared GRES, so ResourceCollection must be set after construction.
''' </summary>
Public Class CStoredProc
    Public ParentForm As Object

    Public WriteOnly Property ResourceCollection() As Collection
        Set(ByVal value As Collection)
            GRES.ResourcesCollection = value
        End Set
    End Property

    Private Sub Class_Initialize_Renamed()
        GRES = New CResxGALVALIO
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
    End Sub

    '   Launch form in a dialog and return any selection to caller
    '   via a function return value.

    Public Function UserSelectStoredProc() As String
        Dim lfrmStoredProc As New frmStoredProc

        With lfrmStoredProc
            .Parent_Renamed = Me
            CentreFormOnScreen(lfrmStoredProc)
            .ShowDialog()
            If .Cancelled = False Then
                UserSelectStoredProc = .txtCallSyntax.Text
            End If
        End With

        lfrmStoredProc.Close()
        lfrmStoredProc.Dispose()
        lfrmStoredProc = Nothing
    End Function

End Class
