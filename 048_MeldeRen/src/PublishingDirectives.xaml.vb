' Code-behind for a WPF user control that fills its instruction text and button captions from
' localized resources, with English fallbacks. It also reports the device scale factor of the
' surface it is drawn on. Hosting forms use that factor to size themselves for DPI.
Imports System.Windows

Public Class PublishingDirectives

    Private Sub btnOK_Click(sender As Object, e As RoutedEventArgs) Handles btnOK.Click

    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As RoutedEventArgs) Handles Me.Loaded
        txtSendSelectedInstructions.Text = GetResValue("SEND_SEL_DIST_INSTR_PUBLISHINGDIRECTIVES", "Send all selected distribution instructions when this workbook is automatically scheduled using a scheduler command.")
        btnTest.Content = GetResValue("TEST_PUBLISHINGDIRECTIVES", "Test")
        btnOK.Content = GetResValue("OK_PUBLISHINGDIRECTIVES", "OK")
        btnCancel.Content = GetResValue("CANCEL_PUBLISHINGDIRECTIVES", "Cancel")
    End Sub

    ''' <summary>
    ''' Gives the device-to-layout ratio, for example 1/1.5 ≈ 0.667 at 144 DPI. Both values stay 1
    ''' while the control has no presentation source yet.
    ''' </summary>
    Public Sub GetInverseScaleFactor(ByRef scaleX As Double, ByRef scaleY As Double)
        Dim source As PresentationSource = PresentationSource.FromVisual(Me)
        scaleX = 1.0
        scaleY = 1.0
        If Not source Is Nothing Then
            scaleX = source.CompositionTarget.TransformToDevice.M11
            scaleY = source.CompositionTarget.TransformToDevice.M22

            scaleX = 1 / scaleX
            scaleY = 1 / scaleY
        End If
    End Sub

    ''' <summary>
    ''' Gives the layout-to-device ratio, so 1.5 at 144 DPI; the values default to 1 when the
    ''' control is not attached.
    ''' </summary>
    Public Sub GetTrueScaleFactor(ByRef scaleX As Double, ByRef scaleY As Double)
        Dim source As PresentationSource = PresentationSource.FromVisual(Me)
        scaleX = 1.0
        scaleY = 1.0
        If Not source Is Nothing Then
            scaleX = source.CompositionTarget.TransformToDevice.M11
            scaleY = source.CompositionTarget.TransformToDevice.M22
        End If
    End Sub

End Class
