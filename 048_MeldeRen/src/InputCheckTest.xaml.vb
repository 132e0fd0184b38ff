' WPF user control code-behind that exposes its root's data context as a cInputCheckTest. Once
' loaded, it fills its label and button captions from resource lookups.
Imports System.Windows
Imports MeldeRen.Evdavia.Engines

Public Class InputCheckTest
    Public Sub New()

        InitializeComponent()

    End Sub

    Public ReadOnly Property DataSource() As cInputCheckTest
        Get
            ' The data context is converted implicitly from Object. It gives Nothing when no
            ' context has been set.
            Return LayoutRoot.DataContext
        End Get
    End Property

    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        lblDescription.Content = GetResValue("SELECT_A_VALUE_INPUTCHECKTEST", "Select a Value")
        btnOK.Content = GetResValue("OK_INPUTCHECKTEST", "OK")
        btnCancel.Content = GetResValue("CANCEL_INPUTCHECKTEST", "Cancel")
    End Sub
End Class
