' Shows a named layout entry with edit, copy and generate buttons, captioned through GetResValue
' with English fallback text.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Markup
Public Class LayoutLoadItem
    Inherits UserControl

    Public Shared ReadOnly LayoutNameProperty As DependencyProperty = DependencyProperty.Register("LayoutName", GetType(String), GetType(LayoutLoadItem), New FrameworkPropertyMetadata(""))

    Public Property LayoutName() As String
        Get
            Return GetValue(LayoutNameProperty)
        End Get
        Set(ByVal Value As String)
            SetValue(LayoutNameProperty, Value)
        End Set
    End Property


    Public Sub New()
        InitializeComponent()
        Try
            ' When the add-in has loaded a theme, the control's own default theme resources are
            ' removed. Any error is only reported through AppErrorHandler, so construction still
            ' succeeds.
            If Globals.ThisAddIn.ThemeLoaded Then
                RemoveDefaultThemeFromDictionary(Me.Resources)
            End If
        Catch ex As Exception
            modCommon.AppErrorHandler(ex.Message, "LoadItem")
        End Try

    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
        ' Runs on every Loaded event, so the captions are set again each time the control
        ' re-enters the tree.
        btnEditLayout.Content = GetResValue("EDIT_LAYOUT_LAYOUTLOADITEM", "Edit Layout")
        btnCopyLayout.Content = GetResValue("COPY_LAYOUT_LAYOUTLOADITEM", "Copy Layout")
        btnGenerateLayout.Content = GetResValue("GENERATE_LAYOUTLOADITEM", "Generate")
    End Sub
End Class
