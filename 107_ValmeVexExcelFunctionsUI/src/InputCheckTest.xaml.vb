' Code-behind for a user control that exposes the DataContext of LayoutRoot as a cInputCheckTest.
' On load it fills its label and button captions from language resources, falling back to English
' text.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Animation

Partial Public Class InputCheckTest
    Inherits Controls.UserControl

    Public Sub New()
        ' Required to initialize variables
        InitializeComponent()
    End Sub

    Public ReadOnly Property DataSource() As cInputCheckTest
        Get
            ' Returns the DataContext unchanged, converted to cInputCheckTest on return, so a
            ' context of another type fails here.
            Return LayoutRoot.DataContext
        End Get
    End Property

    Private Sub UserControl_Loaded(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs) Handles UserControl.Loaded
        lblDescription.Content = modLangResource.GetResValue("SELECT_A_VALUE_INPUTCHECKTEST", "Select a Value")

        btnOK.Content = modLangResource.GetResValue("OK_INPUTCHECKTEST", "OK")
        btnCancel.Content = modLangResource.GetResValue("CANCEL_INPUTCHECKTEST", "Cancel")
    End Sub
End Class
