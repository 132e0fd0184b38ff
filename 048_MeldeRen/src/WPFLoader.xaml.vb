' Fills the loading label from a localized resource on load, with a fallback.
Imports System.Windows
Public Class WPFLoader

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        Me.lblLoading.Content = GetResValue("LOADING_WPFLOADER", "Loading...")
    End Sub

End Class
