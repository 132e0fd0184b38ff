Option Strict Off
Option Explicit On

Imports System.Drawing
Imports Microsoft.VisualBasic.Compatibility.VB6
Friend Class frmProgress
	Inherits System.Windows.Forms.Form
	
	Public WithEvents parent As CData
	Private mstrTitle As String 'Title for when a Parent.Title property is not set
	Public ListenGUID As String
	
	Private moShellUIInfo As CShellUIInfo
	
	WriteOnly Property Title() As String
		Set(Value As String)
      mstrTitle = Value
		End Set
	End Property
	
	WriteOnly Property ProgressColor() As Integer
		Set(Value As Integer)
		lblPrgFront.BackColor = ColorTranslator.FromOle(Value)
		End Set
	End Property
	
	WriteOnly Property ProgressBackColor() As Integer
		Set(Value As Integer)
		lblPrgBack.BackColor = ColorTranslator.FromOle(Value)
		End Set
	End Property

	WriteOnly Property UIInfo() As CShellUIInfo
		Set(Value As CShellUIInfo)
		    If Value IsNot Nothing Then
		        moShellUIInfo = Value
		        If value.HWND_Parent <> 0 Then
			        ' Puts this window inside the host window only when a host handle is given.
			        SetParent(New IntPtr(Handle.ToInt32()), value.HWND_Parent)
		        End If
            End If
		End Set
	End Property

	WriteOnly Property MarqueStyle() As Boolean
	    Set(value As Boolean)
	        timMarque.Enabled = value
	        lblPrgFront.Width = 0
	    End Set
	End Property
	
	Public Sub Delay(Seconds As Double, Optional YieldEvents As Boolean = True)
        'pause for the amount of time specified in seconds
		'I prefer to do it this way rather than using a timer control because
		'if 2 timer's are active at the same time I get problems - VBs fault

		Dim sngNowTime As Date
		Dim sngWakeupTime As Date
		
		'get the current time
		sngNowTime = Now
		sngWakeupTime = DateAdd(Microsoft.VisualBasic.DateInterval.Second, Seconds, sngNowTime)
		
		Do While sngWakeupTime > Now
			'yield to other processes from time to time
			System.Windows.Forms.Application.DoEvents()
		Loop
	End Sub
	
	
	Private Sub frmProgress_Activated(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Activated
'UPGRADE_WARNING: Event frmProgress.Activate may fire when form is initialized. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	On Error Resume Next

	' Runs on every activation, so the window returns to the host's position each time it gains
	' focus.
	MoveWindowToParentGUILocation()

	End Sub
	
	
	Private Sub frmProgress_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
	End Sub
	
	Private Sub parent_Renamed_Progress(Percent As Integer, Message As String, ProcListenGUID As String) Handles parent.Progress
		'Update the progress bar and the current status message
		
		'exit the procedure immediately if this was fired from another process
		If (ListenGUID <> ProcListenGUID) And (ListenGUID <> "") Then Exit Sub
		
		' Converts the back bar's width to a share of itself, e.g. 257 px at 50 % gives 128 px.
		lblPrgFront.Width = CInt(TwipsToPixelsX(PixelsToTwipsX((lblPrgBack.Width)) * (Percent / 100)))
		lblProgress.Text = CStr(Percent) & " %"
		
		' Caption reads mstrTitle, so it shows only the percentage until the Title property or a
		' Title event sets it.
		Text = CStr(Percent) & " % - " & mstrTitle
		
		System.Windows.Forms.Application.DoEvents()

        ' Empty messages leave the log untouched.
        If Message > "" Then
            txtDebug.text = txtDebug.text  & vbCrLf & Message
            ' Moving the caret to the end scrolls the log to the newest line.
            txtDebug.SelectionStart = Len(txtDebug.text) - 1 'Scroll to bottom
        End If

	End Sub
	
	Private Sub parent_Renamed_Title(NewTitle As String, ProcListenGUID As String) Handles parent.Title
        'Update the window's Caption

        'exit the procedure immediately if this was fired from another process
        If (ListenGUID <> ProcListenGUID) And (ListenGUID <> "") Then Exit Sub
        mstrTitle = NewTitle
        Text = NewTitle

	End Sub
	
	Private Sub MoveWindowToParentGUILocation()
	
	    If moShellUIInfo IsNot Nothing Then
	        If moShellUIInfo.HWND_Parent <> 0 Then
		        MoveWindowAbsolute(Handle.ToInt32(), moShellUIInfo.UI_Left, moShellUIInfo.UI_Top)
		    End If
        End If
	End Sub
	
	Private Sub timMarque_Tick(eventSender As Object, eventArgs As EventArgs) Handles timMarque.Tick

        Static mbForward As Boolean

        ' Reset on every tick, so the marque always moves left to right.
        mbForward = True 'Marque from left to right

        'Set the initial marque width
        lblPrgFront.Width = CInt(TwipsToPixelsX(PixelsToTwipsX((lblPrgBack.Width)) / 10))

        ' Each 100 ms tick moves the block one tenth of the bar, e.g. about 25 px on a 257 px bar,
        ' wrapping once it passes the right edge.
        lblPrgFront.Left = CInt(TwipsToPixelsX(PixelsToTwipsX(lblPrgFront.Left) + (PixelsToTwipsX(lblPrgFront.Width) * IIf(mbForward, 1, -1))))

        'Check if marque has passed edge of back label
        If PixelsToTwipsX(lblPrgFront.Left) > PixelsToTwipsX(lblPrgBack.Width) + PixelsToTwipsX(lblPrgBack.Left) Then
            'Restart marque at the start
            lblPrgFront.Left = lblPrgBack.Left
        End If

        System.Windows.Forms.Application.DoEvents()

	End Sub
End Class
