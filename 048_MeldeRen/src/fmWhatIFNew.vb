''' <summary>
''' Hosts the WPF WhatIfForms control inside an ElementHost on a Windows Forms window. The host
''' stays hidden through Load, which subscribes to the control's close, minimize and move events.
''' The host becomes visible and the form topmost on the first Activated event only.
''' </summary>
Public Class fmWhatIFNew
    ''' <summary>
    ''' True from Load until the first Activated event consumes it.
    ''' </summary>
    Dim gBlnLoading As Boolean

    Private Sub fmWhatIF_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        If gBlnLoading = True Then
            gBlnLoading = False

            ElementHost1.Visible = True
            Me.TopMost = True
        End If
    End Sub

    Private Sub fmWhatIF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.Text = GetResValue("EVDAVIAWIZARD_WHATIFANALYZER_TITLE", "What If Analyzer")

        gBlnLoading = True
        ElementHost1.Visible = False

        Dim wiMain As WhatIfForms = ElementHost1.Child    '*CTRLD
        AddHandler wiMain.CloseClick, AddressOf wiMain_CloseClick
        AddHandler wiMain.MinimizeClick, AddressOf wiMain_MinimizeClick
        AddHandler wiMain.ControlMoved, AddressOf wiMain_ControlMoved

    End Sub

    Private Sub wiMain_CloseClick()
        Me.Close()
    End Sub

    Private Sub wiMain_MinimizeClick()
        Me.WindowState = System.Windows.Forms.FormWindowState.Minimized
    End Sub

    Private Sub wiMain_ControlMoved(ByVal ClickPosition As System.Windows.Point)
        ' Subtracts the click offset inside the control from the screen mouse position, e.g. mouse
        ' (500, 300) and offset (20, 10) give Left 480 and Top 290.
        Me.Left = MousePosition.X - ClickPosition.X
        Me.Top = MousePosition.Y - ClickPosition.Y
    End Sub
End Class
