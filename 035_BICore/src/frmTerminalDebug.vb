''' <summary>
''' Shows the debug output of a CData object assigned to Parent in a text box, coloured by kind: red
''' for completion and errors, lime for debug messages, blue for SQL and black for progress. It also
''' sets the window title and lists variable values in lstVars. When ListenGUID is non-empty, each
''' handler except VariableSet drops events whose ProcListenGUID differs, so one window can follow
''' one process. A matching Complete event sets mblnComplete, and only after that does pressing
''' Enter in txtDebug close the form.
''' </summary>
Friend Class frmTerminalDebug
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Starts False on Load and becomes True only when a Complete event passes the ListenGUID
	''' filter.
	''' </summary>
	Dim mblnComplete As Boolean

    Public WithEvents Parent As CData
    ''' <summary>
    ''' An empty value shows events from every process; otherwise only events carrying this exact
    ''' GUID are shown.
    ''' </summary>
    Public ListenGUID As String

    Private Sub frmTerminalDebug_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		mblnComplete = False
		
	End Sub
	
	Private Sub frmTerminalDebug_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		
		With txtDebug
			.Width = Me.ClientRectangle.Width
			.Height = Me.ClientRectangle.Height
		End With
		
	End Sub
	
	Private Sub Parent_Renamed_Complete(ByVal Message As String, ByVal ProcListenGUID As String) Handles Parent.Complete
		
		' With ListenGUID "A", an event tagged "B" is dropped; with ListenGUID empty, it is shown.
		If (ListenGUID <> ProcListenGUID) And ListenGUID <> "" Then
			Exit Sub
		End If
		
		mblnComplete = True
		
		' Empty messages still mark completion but add no text.
		If Message > "" Then
			Call modGUI.AppendToRTFBox(txtDebug, vbCrLf & vbCrLf & Message, System.Drawing.Color.Red)
		End If
		
	End Sub
	
	Private Sub Parent_Renamed_DebugMessage(ByVal Message As String, ByVal ProcListenGUID As String) Handles Parent.DebugMessage
		
		If (ListenGUID <> ProcListenGUID) And ListenGUID <> "" Then
			Exit Sub
		End If
		
		If Message > "" Then
			Call modGUI.AppendToRTFBox(txtDebug, Message, System.Drawing.Color.Lime)
		End If
		
	End Sub
	
	Private Sub Parent_Renamed_DebugSQL(ByVal SQL As String, ByVal ProcListenGUID As String) Handles Parent.DebugSQL
		
		If (ListenGUID <> ProcListenGUID) And ListenGUID <> "" Then
			Exit Sub
		End If
		
		'OK, we have an SQL string, lets see what we have...
		If SQL > "" Then
			Call modGUI.AppendToRTFBox(txtDebug, vbCrLf & vbCrLf & SQL, System.Drawing.Color.Blue)
		End If
		
	End Sub
	
	Private Sub Parent_Renamed_Error_Renamed(ByVal ErrorText As String, ByVal ProcListenGUID As String) Handles Parent.Error_Renamed
		
		If (ListenGUID <> ProcListenGUID) And ListenGUID <> "" Then
			Exit Sub
		End If
		
		Call modGUI.AppendToRTFBox(txtDebug, ErrorText, System.Drawing.Color.Red)
		
	End Sub
	
	Private Sub Parent_Renamed_Progress(ByVal Percent As Integer, ByVal Message As String, ByVal ProcListenGUID As String) Handles Parent.Progress
		
		If (ListenGUID <> ProcListenGUID) And ListenGUID <> "" Then
			Exit Sub
		End If
		
		If Message > "" Then
			Call modGUI.AppendToRTFBox(txtDebug, Message, System.Drawing.Color.Black)
		End If
		
	End Sub
	
	Private Sub Parent_Renamed_Title(ByVal NewTitle As String, ByVal ProcListenGUID As String) Handles Parent.Title
		
		If (ListenGUID <> ProcListenGUID) And ListenGUID <> "" Then
			Exit Sub
		End If
		
		Me.Text = NewTitle
		
	End Sub
	
	''' <summary>
	''' This handler has no GUID filter, and Items.Add always creates a new row, so setting the same
	''' name twice lists it twice.
	''' </summary>
	Private Sub Parent_Renamed_VariableSet(ByVal VariableName As String, ByVal Value As String) Handles Parent.VariableSet
		
		Dim objItem As System.Windows.Forms.ListViewItem
		
		objItem = lstVars.Items.Add(VariableName)
		' A freshly added item holds only its own text sub-item, so the Else branch is the one
		' that normally adds the value column.
		If objItem.SubItems.Count > 1 Then
			objItem.SubItems.Item(1).Text = Value
		Else
            objItem.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, Value))
        End If
		
	End Sub
	
	Private Sub txtDebug_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles txtDebug.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' Enter does nothing until a matching Complete event has arrived.
		If mblnComplete And KeyAscii = 13 Then
			Me.Close()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
