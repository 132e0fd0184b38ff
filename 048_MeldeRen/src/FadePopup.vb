Imports System.Windows.Controls.Primitives

Namespace Global.ValmeVex.ExcelFunctions.Controls.Misc

    ''' <summary>
    ''' A popup that fades in as it opens; the layout wizard styles its popups on it.
    ''' </summary>
    Public Class FadePopup
        Inherits Popup

        Public Sub New()
            AllowsTransparency = True
            PopupAnimation = PopupAnimation.Fade
        End Sub

    End Class

End Namespace
