' Shows a dialog that lists the script language commands, lets the user fill in parameters for the
' chosen command, and previews the finished script. Build fills the list and stores each command
' object in its item's Tag. Selecting an item rebuilds the parameter label and text box pairs from
' that object. SelectedScript puts the text box values into the syntax placeholders. OK and Cancel
' only hide the form, so the caller reads Cancelled and SelectedScript afterwards.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmInsertScriptWizard
	Inherits System.Windows.Forms.Form
	
	Dim initialized As Boolean
	Dim mclnCmds As Collection
	Public Cancelled As Boolean
	
	Public Sub Build()
		'Display the script commands in the list...
		Dim mlngN As Integer
		Dim lsti As System.Windows.Forms.ListViewItem
		
		'We dont need "THEN" in the list. Its inserted automatically
		'for the user by the comp script command.
		mclnCmds = modETL.GetPublicEvdaviaScriptLangaugeCommands
		For mlngN = 1 To mclnCmds.Count
			If mclnCmds.Item(mlngN).Command <> "THEN" Then
				lsti = lstCmnds.Items.Add(mclnCmds.Item(mlngN).Command, mclnCmds.Item(mlngN).Command, "")
				' Sub-item 0 already holds the command text, so the syntax goes in column 1. It
				' overwrites that column when it exists and inserts it otherwise.
				If lsti.SubItems.Count > 1 Then
					lsti.SubItems.Item(1).Text = mclnCmds.Item(mlngN).Syntax
				Else
					Call lsti.SubItems.Insert(1, New System.Windows.Forms.ListViewItem.ListViewSubItem(Nothing, mclnCmds.Item(mlngN).Syntax))
				End If
				' SelectedScript and the selection handler read this Tag back as the command
				' object.
				lsti.Tag = mclnCmds.Item(mlngN)
			End If
		Next 
		lstCmnds.Columns.Item(1).Width = lstCmnds.Width
	End Sub
	
	ReadOnly Property SelectedScript As String
		Get
			Dim lobjPLangCmd As CEvdaviaScriptSommand
			Dim i As Integer
			Dim lvarParams As Object
			
			If Not (lstCmnds.FocusedItem Is Nothing) Then
				lobjPLangCmd = lstCmnds.FocusedItem.Tag
				SelectedScript = lobjPLangCmd.Syntax
				lvarParams = lobjPLangCmd.Parameters
				
				If Not IsNothing(lvarParams) Then
					' Placeholders are replaced from the highest index down. With eleven
					' parameters, "%11" is replaced before "%1". Replacing "%1" first would turn
					' "%11" into the first value followed by "1".
					For i = UBound(lvarParams) To LBound(lvarParams) Step -1
						' Replace the param place holder in the syntax
						' with the user entered param...
						If Not (txtParam.UBound < i + 1) Then
							SelectedScript = Replace(SelectedScript, "%" & CStr(i + 1), txtParam.Item(i + 1).Text)
						End If
					Next i
				End If
			End If
		End Get
	End Property
	
	ReadOnly Property SelectedScriptExample As String
		Get
			
		End Get
	End Property
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		' Only Cancel sets this flag. OK leaves it as it was.
		Cancelled = True
		Me.Hide()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Me.Hide()
	End Sub
	
	
	Private Sub Label2_Click()
		
	End Sub
	
	Private Sub lstCmnds_ItemClick() Handles lstCmnds.SelectedIndexChanged

        Dim objPLangCmd As CEvdaviaScriptSommand
        Dim i As Integer
        Dim vParams As Object

        ' Removes the boxes and labels loaded for the previous command, keeping index 0 as the
        ' template.
        For i = txtParam.UBound To 1 Step -1
            txtParam.Unload(i)
        Next i

        For i = lblParam.UBound To 1 Step -1
            lblParam.Unload(i)
        Next i

        If Not (lstCmnds.FocusedItem Is Nothing) Then

            'Lookup the function mapping collection for the function param ID...
            objPLangCmd = lstCmnds.FocusedItem.Tag
            vParams = objPLangCmd.Parameters
            If Not IsNothing(vParams) Then
                For i = LBound(vParams) To UBound(vParams)
                    Call txtParam.Load(txtParam.UBound + 1)
                    Call lblParam.Load(lblParam.UBound + 1)
                    With txtParam.Item(txtParam.UBound)
                        .Text = ""
                        .Visible = True
                        ' Each new control moves down 650 twips per parameter index. For example,
                        ' index 2 sits 1300 twips below its starting position.
                        .Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) + (i * 650)))
                    End With
                    With lblParam.Item(lblParam.UBound)
                        .Text = vParams(i)
                        .Visible = True
                        .Top = CInt(VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(.Top) + (i * 650)))
                        .AutoSize = True
                    End With
                Next i
            End If
            txtDescription.Text = objPLangCmd.Description
            rtfExample.Text = modETL.GetEvdaviaScriptRTF(objPLangCmd.Example)
            ' The boxes were just cleared, so the preview first shows every placeholder replaced
            ' with empty text.
            rtfUserCommand.Text = modETL.GetEvdaviaScriptRTF(SelectedScript)
        End If
    End Sub
	
	Private Sub txtParam_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtParam.TextChanged
		If initialized = False Then Exit Sub
		
		Dim Index As Short = txtParam.GetIndex(eventSender)
		
		rtfUserCommand.Text = modETL.GetEvdaviaScriptRTF(SelectedScript)
	End Sub
	
    Private Sub frmInsertScriptWizard_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData carries its modifier flags above bit 16. Dividing by &H10000 turns them into the
        ' Shift value that ActionKeyCode expects.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error GoTo ErrorHandler
        Call modContentLinks.ActionKeyCode(KeyCode, Shift, Me, "")
        Exit Sub
ErrorHandler:
        ' Choosing Retry in the error handler runs the failing statement again through Resume.
        If modErrorHandler.AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, CStr(Err.HelpContext), False) = MsgBoxResult.Retry Then
            Resume
        End If
    End Sub
End Class
