' Shows resource credits text in a label that starts below the form's visible height and moves
' upward on each timer tick until roughly vertically centred, and clicking the close label hides
' the form.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Friend Class frmEasterEgg
	
	Inherits System.Windows.Forms.Form
	Dim mstrCredits As String

    ' Create the mstrCredits as a resource string
    Private Sub cmdOk_Click()
        Me.Hide()

    End Sub
	
	Private Sub frmEasterEgg_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		mstrCredits = My.Resources.str999
		' Pipe characters in the resource text mark line breaks.
		mstrCredits = Replace(mstrCredits, "|", vbCrLf)
		lblCredits.Top = Me.Height
		lblCredits.Text = mstrCredits
		timScroll.Interval = 50
		
	End Sub
	
	Private Sub lblClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lblClose.Click
		Me.Hide()
	End Sub

    Private Sub timScroll_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles timScroll.Tick
        On Error Resume Next

        ' Scrolling stops once the label's top reaches half the difference between form and label
        ' heights, so a 6000-twip form with a 2000-twip label stops at 2000 twips.
        If VB6.PixelsToTwipsY(lblCredits.Top) > (VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(lblCredits.Height)) / 2 Then

            ' Each tick moves the label up 50 twips, converted back to whole pixels.
            lblCredits.Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(lblCredits.Top) - 50))

            System.Windows.Forms.Application.DoEvents()

        End If
        Exit Sub
    End Sub
End Class
