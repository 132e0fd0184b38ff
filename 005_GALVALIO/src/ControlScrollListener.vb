' Subclasses a control's window handle to raise ControlScrolled when scrolling finishes. A
' scrollbar message raises the event on SB_ENDSCROLL. A mouse-wheel message starts a 10 ms timer
' whose tick raises the event once and then stops the timer. Dispose stops the timer and releases
' the handle.
Imports System.Windows.Forms

Class ControlScrollListener
    Inherits NativeWindow
    Implements IDisposable

    Public Event ControlScrolled(ByVal sender As Object, ByVal e As EventArgs)

#Region " Windows API"

    Private Const WM_HSCROLL As UInteger = &H114
    Private Const WM_VSCROLL As UInteger = &H115
    Private Const WM_MOUSEWHEEL As UInteger = &H20A

    Private Const SB_ENDSCROLL As Integer = &H8

#End Region

    Private Const LVN_FIRST As Integer = 0 - 100
    Private Const LVN_BEGINSCROLL As Integer = LVN_FIRST - 80
    Private Const LVN_ENDSCROLL As Integer = LVN_FIRST - 81

    Private ReadOnly _control As Control
    Private _mwScrollRefreshTimer As Timer

    Public Sub New(ByVal control As Control)
        _control = control
        ' Reading Handle creates the control's window if it does not exist yet, so the listener
        ' can attach to it.
        AssignHandle(control.Handle)
        SetupTimer()
    End Sub

    Protected Property Disposed() As Boolean

    Overloads Sub Dispose() _
        Implements IDisposable.Dispose

        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

    Private Overloads Sub Dispose(ByVal disposing As Boolean)
        ' The Disposed flag makes repeated calls harmless. The handle is released even when
        ' disposing is False.
        If Disposed Then Return
        If disposing Then
            _mwScrollRefreshTimer.Stop()
            RemoveHandler _mwScrollRefreshTimer.Tick, AddressOf mwScrollRefreshTimer_Tick
            _mwScrollRefreshTimer.Dispose()
        End If

        ReleaseHandle()
        Disposed = True
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' The listener inspects each message before the control's own processing runs.
        HandleControlScrollMessages(m)
        MyBase.WndProc(m)
    End Sub

    Private Sub SetupTimer()
        _mwScrollRefreshTimer = New Timer()
        _mwScrollRefreshTimer.Interval = 10
        AddHandler _mwScrollRefreshTimer.Tick, AddressOf mwScrollRefreshTimer_Tick
    End Sub

    Private Sub HandleControlScrollMessages(ByVal m As Message)
        If m.Msg = WM_HSCROLL Or m.Msg = WM_VSCROLL Then
            If m.WParam.ToInt32() = SB_ENDSCROLL Then
                RaiseEvent ControlScrolled(_control, New EventArgs)
            End If
        ElseIf m.Msg = WM_MOUSEWHEEL Then
            ' Raising the event from the timer tick lets the wheel message reach the control
            ' first, because this code runs before MyBase.WndProc.
            _mwScrollRefreshTimer.Start()
        End If
    End Sub

    Private Sub mwScrollRefreshTimer_Tick(ByVal sender As Object, ByVal e As EventArgs)
        _mwScrollRefreshTimer.Stop()
        RaiseEvent ControlScrolled(_control, New EventArgs)
    End Sub

End Class
