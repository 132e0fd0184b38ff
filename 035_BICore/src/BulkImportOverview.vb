''' <summary>
''' Shows progress for a bulk import that the caller drives one step at a time: UpdateProgress
''' before each file, UpdateStatus after it, and SetComplete at the end. Cancel only sets a flag,
''' which UpdateProgress reports back as False. SetComplete then closes the window after a short
''' delay.
''' </summary>
Public Class BulkImportOverview

    Private Const CLOSE_DURATION As Integer = 1000

    Private _totalReports As Integer
    Private _currentReportIndex As Integer
    Private _cancelRequested As Boolean
    ''' <summary>
    ''' The button sets only _cancelRequested. _cancelled is set once UpdateProgress acts on that
    ''' request, and SetComplete reads it.
    ''' </summary>
    Private _cancelled As Boolean
    Private closeTimer As Timer

    Public Sub New(ByVal totalReportCount As Integer)
        InitializeComponent()
        _totalReports = totalReportCount
        _currentReportIndex = 0
    End Sub

    Private Sub BulkImportOverview_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        lblOverallProgress.Text = $"0 of {_totalReports} reports imported"
        lblCurrentImport.Text = "Initializing..."
        pbOverallProgress.Step = 1
        pbOverallProgress.Minimum = 0
        ' The bar runs from 0 to the report count, so the caller's zero-based index plus one stays
        ' in range.
        pbOverallProgress.Maximum = _totalReports
        pbOverallProgress.Value = 0
        Me.CenterToScreen()
        Me.Location = New System.Drawing.Point(Me.Location.X, Me.Location.Y - 10)
    End Sub

    Public Function UpdateProgress(currentReport As Integer, currentReportName As String) As Boolean
        If _cancelRequested Then
            _cancelled = True
            Return False
        End If

        _currentReportIndex = currentReport

        Me.lblCurrentImport.Text = $"Importing {currentReportName}"
        Me.pbOverallProgress.Value = _currentReportIndex + 1

        Return True
    End Function

    Public Sub UpdateStatus(currentReport As Integer)
        Me.lblOverallProgress.Text = $"{(currentReport + 1)} of {_totalReports} reports imported"
    End Sub

    Public Sub SetComplete()

        ' A cancelled run keeps the last counts shown. Only a completed run forces the bar and
        ' label to the full total.
        If _cancelled Then
            Me.lblCurrentImport.Text = "Import Process Cancelled"
        Else
            Me.lblCurrentImport.Text = "Imports Complete"
            Me.pbOverallProgress.Value = _totalReports
            Me.lblOverallProgress.Text = $"{_totalReports} of {_totalReports} reports imported"
        End If

        Me.btnCancel.Enabled = False

        ' A Forms timer ticks on the UI thread, so the window closes itself after one second
        ' without blocking the caller.
        closeTimer = New Timer()
        closeTimer.Interval = CLOSE_DURATION
        AddHandler closeTimer.Tick, AddressOf CloseTimer_Tick
        closeTimer.Start()

    End Sub

    Private Sub CloseTimer_Tick(sender As Object, e As EventArgs)
        closeTimer.Stop()
        Me.Close()
    End Sub

    ''' <summary>
    ''' Disabling the button keeps further presses from repeating the request.
    ''' </summary>
    Private Sub btnCancel_MouseDown(sender As Object, e As MouseEventArgs) Handles btnCancel.MouseDown
        _cancelRequested = True
        Me.btnCancel.Text = "Cancelling..."
        Me.btnCancel.Enabled = False
    End Sub

    ''' <summary>
    ''' Keyboard activation raises Click without MouseDown, so it is routed through the same
    ''' handler.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        btnCancel_MouseDown(sender, Nothing)
    End Sub

End Class
