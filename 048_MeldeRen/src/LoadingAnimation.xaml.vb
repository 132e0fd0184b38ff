' On load, fills the loading caption from a resource lookup, passing a key and a default text.
Imports System.Windows

Public Class LoadingAnimation

    Private Sub userControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        txtLoading.Text = GetResValue("LOADING_LOADINGANIMATION", "Loading...")
    End Sub

End Class
