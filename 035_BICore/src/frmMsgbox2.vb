' Builds a custom message box: ShowMsgbox fills parallel button-caption and result arrays for the
' requested style, presets a default result, sizes the form around the measured prompt, then lays
' out the label and centers a row of buttons, loading extra ones from the cmd control array. A
' button click copies its matching result into mResult and hides the form, and callers read
' MsgBoxResult afterwards. ShowMsgbox must run before any click, since it fills the result array.
' Layout arithmetic is done in twips and converted back to pixels on assignment.
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmMsgbox2
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Values match the classic VB MsgBoxResult codes (OK 1, Cancel 2, Yes 6, No 7), so results
    ''' compare directly with those constants.
    ''' </summary>
    Enum Msgbox2Result
        eOK = 1
        eCancel = 2
        eYes = 6
        eNo = 7
    End Enum

    ''' <summary>
    ''' Values match the classic VB button-style codes, so OKOnly is 0, OKCancel is 1 and YesNo is
    ''' 4.
    ''' </summary>
    Enum Msgbox2Style
        eOKOnly
        eOKCancel
        eYesNo = 4
    End Enum

    Dim mResult As Msgbox2Result
    ''' <summary>
    ''' Index i gives both the caption and the result of cmd(i).
    ''' </summary>
    Dim marrButtonText() As String
    Dim marrButtonResult() As Msgbox2Result



    Public ReadOnly Property MsgBoxResult() As Msgbox2Result
        Get
            MsgBoxResult = mResult
        End Get
    End Property


    ''' <summary>
    ''' TextRenderer measures in pixels with the form's font, and the result is converted so it can
    ''' be compared with the other twips values below.
    ''' </summary>
    Private Function GetPromptHeight(ByVal PromptText As String) As Integer
        GetPromptHeight = PixelsToTwipsY(TextRenderer.MeasureText(PromptText, Me.Font).Height)
    End Function

    Private Function GetPromptWidth(ByVal PromptText As String) As Integer
        GetPromptWidth = PixelsToTwipsX(TextRenderer.MeasureText(PromptText, Me.Font).Width)
    End Function

    Public Sub ShowMsgbox(ByVal Prompt As String, Optional ByVal Buttons As Msgbox2Style = Msgbox2Style.eOKOnly, Optional ByVal Title As String = "")
        Select Case Buttons
            Case Msgbox2Style.eOKOnly
                ReDim marrButtonResult(0)
                ReDim marrButtonText(0)
                marrButtonResult(0) = Msgbox2Result.eOK
                marrButtonText(0) = "OK"

                ' This result stands if the form closes without a button press. Yes/No falls
                ' back to No.
                mResult = Msgbox2Result.eOK
            Case Msgbox2Style.eOKCancel
                ReDim marrButtonResult(1)
                ReDim marrButtonText(1)
                marrButtonResult(0) = Msgbox2Result.eOK
                marrButtonResult(1) = Msgbox2Result.eCancel
                marrButtonText(0) = "OK"
                marrButtonText(1) = "Cancel"

                mResult = Msgbox2Result.eCancel
            Case Msgbox2Style.eYesNo
                ReDim marrButtonResult(1)
                ReDim marrButtonText(1)
                marrButtonResult(0) = Msgbox2Result.eYes
                marrButtonResult(1) = Msgbox2Result.eNo
                ' Yes/No captions come from GLL lookups, while the OK and Cancel captions are
                ' fixed strings.
                marrButtonText(0) = GLL("HEAD_YES", Nothing)
                marrButtonText(1) = GLL("HEAD_NO", Nothing)

                mResult = Msgbox2Result.eNo
        End Select


        Me.lblPrompt.Text = Prompt

        ' The prompt should fit the form height less two button heights. A taller prompt grows the
        ' form to prompt plus two buttons, capped at screen height less 100 twips. A shorter one
        ' shrinks it to prompt plus three buttons, e.g. a 600-twip prompt with 345-twip buttons
        ' gives 1635 twips.
        If GetPromptHeight(Prompt) > (PixelsToTwipsY(Me.Height) - ((PixelsToTwipsY(Me.cmd(0).Height) * 2))) Then
            If GetPromptHeight(Prompt) < (PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - ((PixelsToTwipsY(Me.cmd(0).Height) * 2))) Then
                Me.Height = TwipsToPixelsY(GetPromptHeight(Prompt) + PixelsToTwipsY(Me.cmd(0).Height) * 2)
            Else
                Me.Height = TwipsToPixelsY(PixelsToTwipsY(Screen.PrimaryScreen.Bounds.Height) - 100)
            End If
        ElseIf GetPromptHeight(Prompt) < (PixelsToTwipsY(Me.Height) - ((PixelsToTwipsY(Me.cmd(0).Height) * 2))) Then
            Me.Height = TwipsToPixelsY(GetPromptHeight(Prompt) + (PixelsToTwipsY(Me.cmd(0).Height) * 3))
        End If

        ' A narrower prompt still keeps room for the button row: n × (button width + 100) + 300
        ' twips, e.g. two 1125-twip buttons need 2750 twips.
        If GetPromptWidth(Prompt) > PixelsToTwipsX(Me.Width) Then
            If GetPromptWidth(Prompt) < PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) Then
                Me.Width = TwipsToPixelsX(GetPromptWidth(Prompt))
            Else
                Me.Width = TwipsToPixelsX(PixelsToTwipsX(Screen.PrimaryScreen.Bounds.Width) - 200)
            End If
        ElseIf GetPromptWidth(Prompt) < PixelsToTwipsX(Me.Width) Then
            If GetPromptWidth(Prompt) < ((UBound(marrButtonText) + 1) * (PixelsToTwipsX(Me.cmd(0).Width) + 100) + 300) Then
                Me.Width = TwipsToPixelsX(((UBound(marrButtonText) + 1) * (PixelsToTwipsX(Me.cmd(0).Width) + 100) + 300))
            Else
                Me.Width = TwipsToPixelsX(GetPromptWidth(Prompt) + 100)
            End If
        End If

        Me.Refresh()
        ' Form Height includes the title bar and borders, so the buttons sit 2.5 button heights
        ' above the outer bottom edge.
        Me.cmd(0).Top = TwipsToPixelsY(PixelsToTwipsY(Me.Height) - (PixelsToTwipsY(Me.cmd(0).Height) * 2.5))
        Me.lblPrompt.Width = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - PixelsToTwipsX(lblPrompt.Left)) - 50)
        ' The form is reset to the label's right edge plus 150 twips, so it ends 100 twips wider
        ' than the label left it.
        Me.Width = TwipsToPixelsX(PixelsToTwipsX(Me.lblPrompt.Left) + PixelsToTwipsX(Me.lblPrompt.Width) + 150)
        Me.lblPrompt.Height = TwipsToPixelsY(PixelsToTwipsY(Me.cmd(0).Top) - PixelsToTwipsY(Me.lblPrompt.Top))

        ' A blank title falls back to the application title from My.Application.Info.
        If Title > "" Then
            Me.Text = Title
        Else
            Me.Text = My.Application.Info.Title
        End If

        Me.cmd(0).Text = marrButtonText(0)
        ' Centers the whole row: e.g. a 4000-twip form with two 1125-twip buttons gives (4000 -
        ' 2450) / 2 = 775 twips.
        Me.cmd(0).Left = TwipsToPixelsX((PixelsToTwipsX(Me.Width) - ((PixelsToTwipsX(Me.cmd(0).Width) + 100) * (UBound(marrButtonText) + 1))) / 2)
        Dim i As Short
        ' Runs zero times for OK-only. Each loaded button sits 100 twips right of the previous
        ' one.
        For i = 1 To UBound(marrButtonText)
            Me.cmd.Load(i)
            Me.cmd(i).Text = marrButtonText(i)
            Me.cmd(i).Visible = True
            Me.cmd(i).Left = TwipsToPixelsX(PixelsToTwipsX(Me.cmd(i - 1).Left) + PixelsToTwipsX(Me.cmd(i - 1).Width) + 100)
        Next i

    End Sub

    Private Sub cmd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmd.Click
        ' The control-array index maps straight back to marrButtonResult.
        Dim Index As Short = Me.cmd.GetIndex(CType(eventSender, System.Windows.Forms.Button))

        mResult = marrButtonResult(Index)
        ' Hiding rather than closing keeps the form alive, so the caller can still read
        ' MsgBoxResult.
        Me.Hide()
    End Sub


End Class
