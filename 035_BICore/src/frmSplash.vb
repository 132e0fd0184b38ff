' Shows a timed splash window whose logo bitmap is picked from branding settings and product
' checks, with a stored branding image as fallback. Loading the form runs BuildSplash, which sizes
' the window to the logo, centres it and then starts Timer1. Each tick adds the timer interval to
' an elapsed counter, moves two labels in express mode, and closes the form once the counter
' passes DisplayFor; any key press closes it sooner.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmSplash
	Inherits System.Windows.Forms.Form
	
	Private Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal HWND As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer
	Private Const GWL_EXSTYLE As Short = -20
	Private Const WS_EX_TRANSPARENT As Integer = 32
	
	''' <summary>
	''' Total display time, in the same units as Timer1.Interval, compared against the running total
	''' in cw.
	''' </summary>
	Public DisplayFor As Integer
	Private cv As Integer
	''' <summary>
	''' Elapsed display time; it starts at zero and grows by Timer1.Interval on every tick.
	''' </summary>
	Private cw As Integer
	
	Private Sub BuildSplash()
        On Error Resume Next
        Dim sFile As String
        ' With branding on, the older payroll solution uses the folder without XP Images, an
        ' unmatched product uses a .sps file named after the assembly, and every other case uses
        ' the XP Images Wizlogo bitmap. If that file is missing, the splash_logo branding blob
        ' fills picLogo instead.
        If CBool(GSesh.Item("BrandingEnabled")) Then
            If IsPastelV11BIProduct() Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\XP Images\Wizlogo.bmp"
            ElseIf IsPastelXpressV11BIProduct() Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\XP Images\Wizlogo.bmp"
            ElseIf GSesh.Item("SolutionID") = Solution.PayrollOld Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\Wizlogo.bmp"
            ElseIf GSesh.Item("SolutionID") = Solution.BPDS11 Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\XP Images\Wizlogo.bmp"
            ElseIf (GSesh.Item("SolutionID") = Solution.Payroll) Or _
                (IsPastel2009BIProduct()) Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\XP Images\Wizlogo.bmp"
            ElseIf GSesh.Item("SolutionID") = Solution.BPDS12 Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\XP Images\Wizlogo.bmp"
            ElseIf (GSesh.Item("SolutionID") = Solution.BPDS13) Or _
                (IsPastelXpress2009BIProduct()) Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\XP Images\Wizlogo.bmp"
            ElseIf IsPastelAuditorBIProduct() Then
                sFile = WrapPath(My.Application.Info.DirectoryPath) & "Custom\Images\XP Images\Wizlogo.bmp"
            Else
                sFile = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".sps"
            End If
            If DoesFileExist(sFile) = True Then
                With Me.picLogo
                    .BackgroundImageLayout = Windows.Forms.ImageLayout.None
                    .BackgroundImage = System.Drawing.Bitmap.FromFile(sFile)
                End With
            Else
                BrandingBlobToPictureCtrl("splash_logo", Me.picLogo)
            End If
            ' The form takes the picture box's size, so the window matches the logo before it is
            ' centred.
            Me.Width = Me.picLogo.Width
            Me.Height = Me.picLogo.Height
        Else
            sFile = WrapPath(My.Application.Info.DirectoryPath) & My.Application.Info.AssemblyName & ".sps"
            If DoesFileExist(sFile) = True Then
                With Me.picLogo
                    .BackgroundImageLayout = Windows.Forms.ImageLayout.None
                    .BackgroundImage = System.Drawing.Bitmap.FromFile(sFile)
                End With
            End If
            Me.Width = Me.picLogo.Width
            Me.Height = Me.picLogo.Height
        End If

        CentreFormOnScreen(Me)
        Me.Timer1.Enabled = True
		Exit Sub
Error_Renamed: 
		MsgBox(GLOB.AXLentAdmin.GetLabel("MISSING_OBVOLOR_DLL", CStr(gstrSystemName)), MsgBoxStyle.Exclamation + MsgBoxStyle.OKOnly, GLOB.AXLentAdmin.GetLabel("HEAD_MISSING_OBVOLOR_DLL"))
		Me.Timer1.Enabled = True
		Err.Clear()
	End Sub
	
	Private Sub frmSplash_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
		' Any key closes the splash, and the key character is written back unchanged.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Me.Close()
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub frmSplash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		BuildSplash()
	End Sub

    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        On Error Resume Next

        If gblnExpressVer Then
            lblExpressA.Visible = True
            lblExpressB.Visible = True

            ' Labels move only during the first half of DisplayFor. Example: DisplayFor 3000 and
            ' cw 500 give (1500 - 500) / 3000, one third, so lblExpressA sits a third of the way
            ' in from the left and top, and lblExpressB a third in from the right. By cw 1500 the
            ' fraction reaches zero.
            If 0.5 * DisplayFor > cw Then
                lblExpressA.Left = CInt(VB6.TwipsToPixelsX((((0.5 * DisplayFor) - cw) / DisplayFor) * VB6.PixelsToTwipsX(Me.Width)))
                lblExpressA.Top = CInt(VB6.TwipsToPixelsY((((0.5 * DisplayFor) - cw) / DisplayFor) * VB6.PixelsToTwipsY(Me.Height)))
                lblExpressB.Left = CInt(VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.Width) - (((0.5 * DisplayFor) - cw) / DisplayFor) * VB6.PixelsToTwipsX(Me.Width) - VB6.PixelsToTwipsX(lblExpressB.Width)))
                lblExpressB.Top = lblExpressA.Top
            End If
        End If

        ' Example: with DisplayFor 2000 and an interval of 500, cw reaches 2500 on the fifth tick,
        ' the first where DisplayFor < cw, so the form closes then.
        cw += Timer1.Interval

        If DisplayFor < cw Then
            Me.Hide()
            Me.Close()
        End If
    End Sub
End Class
