' Dialog that shows a title, scrollable message text and optional top and bottom captions, with
' button captions supplied to the constructor.
Imports System.Windows.Forms

Public Class frmScrollableMsgBox
#Region ""

    Public Sub New(ByVal title As String, ByVal message As String, Optional ByVal OKText As String = "OK", Optional ByVal CANCELText As String = "Cancel", Optional ByVal topText As String = "", Optional ByVal bottomText As String = "",   Optional ByVal OKOnly As Boolean = False)
        InitializeComponent()

        Me.Text  = title
        txtText.Text = message
        cmdOK.Text = OKText
        cmdCancel.Text = CANCELText

        If OKOnly Then
            ' With OKOnly, OK takes Cancel's horizontal position and Cancel is hidden, leaving one
            ' button.
            cmdOK.Left = cmdCancel.Left
            cmdCancel.Visible = False
        End If

        lblTopText.Text = topText

        lblBottomText.Text = bottomText

    End Sub
#End Region ' "Constructors"

End Class
