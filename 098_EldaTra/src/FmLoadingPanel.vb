' Overlays a loading panel on a main form, with a marquee progress bar centred between a "please
' wait" label and a status label. DockLoadingPanel sizes and places the panel over the main form's
' client area. The Load and Resize handlers keep the three controls centred through
' DoVerticalAlignment. ShowMessage changes the status label. It goes through SetText and
' SetVisible, which use Invoke to move the work onto the panel's UI thread when called from
' another thread.
Imports System.Windows.Forms
Public Class FmLoadingPanel


    Delegate Sub SetCallback(ByRef control As Control, ByVal visible As Boolean)
    Delegate Sub SetTextCallback(ByRef control As Control, ByVal text As String)

    ''' <summary>
    ''' When called from a background thread, this marshals itself back through Invoke with the same
    ''' arguments and runs the else branch on the UI thread. Errors are shown in a message box and
    ''' are not rethrown.
    ''' </summary>
    Private Sub SetVisible(ByRef controlObject As Control, ByVal visible As Boolean)
        Try
            If InvokeRequired Then

                Dim d As SetCallback = AddressOf SetVisible
                Invoke(d, New Object() {controlObject, visible})

            Else

                controlObject.Visible = visible

            End If
        Catch e As Exception
            MsgBox("Error: " & e.Message)
        End Try
    End Sub

    Private Sub SetText(ByRef controlObject As Control, ByVal text As String)
        Try
            If InvokeRequired Then
                Dim d As SetTextCallback = AddressOf SetText
                Invoke(d, New Object() {controlObject, text})
            Else
                controlObject.Text = text
            End If
        Catch e As Exception
            MsgBox("Error: " & e.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces the LOADING_REPORTS text set at Load and makes sure the label is visible. It can be
    ''' called from any thread.
    ''' </summary>
    Public Sub ShowMessage(ByVal Message As String)
        SetText(lblEnsuring, Message)
        SetVisible(lblEnsuring, True)
    End Sub

    ''' <summary>
    ''' Docks the LoadingPanel to the MainForm
    ''' Realises the following layout:
    ''' 
    ''' ___________
    ''' |---------|  
    ''' |   LP    |  
    ''' |_________|  
    ''' |_________| 
    ''' 
    ''' There are 2 margins 
    '''     1.
    '''_______________________
    '''|  |   ______   |     |  
    '''|  |   | LP |   |     |  
    '''|  |   |____|   |     |  
    '''|__|____________|_____|  
    '''
    '''     2.
    '''_______________________
    '''|  |   LP   |     |    |  
    '''|__|________|_____|____|  
    '''
    ''' </summary>
    Public Sub DockLoadingPanel(ByRef mainForm As Form)
        Dim horizontalMargin As Integer
        Dim verticalMargin As Integer
        Dim posX As Integer
        Dim posY As Integer
        Dim width As Integer
        Dim height As Integer


        ' VB "/" divides as floating point, and storing the result in an Integer rounds it.
        ' Example: Width 816 and ClientSize.Width 800 give a margin of 8. With Height 639 and
        ' ClientSize.Height 600, the vertical margin is 39-8=31. The panel then sits at Left+7 and
        ' Top+30 and is 802 by 602.
        horizontalMargin = (mainForm.Width - mainForm.ClientSize.Width) / 2
        verticalMargin = mainForm.Height - mainForm.ClientSize.Height - horizontalMargin

        posX = mainForm.Left + horizontalMargin - 1
        posY = mainForm.Top + verticalMargin - 1
        width = mainForm.Width - (horizontalMargin - 1) * 2
        height = mainForm.Height - ((verticalMargin - 1) + (horizontalMargin - 1))

        Me.Left = posX
        Me.Top = posY
        Me.Width = width
        Me.Height = height

    End Sub

    Private Sub FmLoadingPanel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        labLoading.Text = My.Resources.LOADING_PLEASE_WAIT
        lblEnsuring.Text = My.Resources.LOADING_REPORTS

        ' The bar is made half as wide as the panel and centred horizontally. Its left/right
        ' anchoring then stretches it as the panel widens.
        ProgressBarMain.Width = Me.Width / 2
        ProgressBarMain.Left = ((Me.Width / 2) - ProgressBarMain.Width / 2)
        ProgressBarMain.Style = ProgressBarStyle.Marquee
        ProgressBarMain.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right

        ' Vertical placement depends on the current height, so it runs here and again on every
        ' resize.
        DoVerticalAlignment()

        Me.BackColor = System.Drawing.Color.DarkGray


    End Sub

    ''' <summary>
    ''' The layout is redone on each resize, and Refresh repaints the panel at once.
    ''' </summary>
    Private Sub FmLoadingPanel_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        DoVerticalAlignment()
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' LB      the labLoading label
    ''' PBM     the Progressbar
    ''' lblE    the lblEnsuring label
    ''' 
    ''' 
    ''' ---------------------
    ''' |                   |
    ''' |       [LB]        |
    ''' |      [PBM]        |
    ''' | enough space      |
    ''' |     [LblE]        |
    ''' |                   |  normally does not fit in the control
    ''' |                   |
    ''' |                   |
    ''' ---------------------
    ''' 
    ''' This control should realise the layout above centered in the container
    ''' 
    ''' 
    ''' </summary>
    Private Sub DoVerticalAlignment()
        ' Example: a panel 200 high with a 20-high bar puts the bar at 90. A 15-high labLoading
        ' goes to 63, and lblEnsuring goes to 122, keeping 12 pixels on each side.
        ProgressBarMain.Top = ((Me.Height / 2) - ProgressBarMain.Height / 2)

        labLoading.Top = ProgressBarMain.Top - (labLoading.Height + 12)
        labLoading.Left = (Me.Width / 2) - labLoading.Width / 2

        lblEnsuring.Top = ProgressBarMain.Top + ProgressBarMain.Height + 12
        lblEnsuring.Left = ((Me.Width / 2) - lblEnsuring.Width / 2)

    End Sub

End Class
