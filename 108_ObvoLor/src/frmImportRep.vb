' Modal dialog that gathers a destination group, a name and, when shown, a target connection for
' importing a report or cube definition. The caller sets GroupType and optionally CubeDefMode,
' shows the form, then reads Cancelled. OK clears Cancelled only after validation passes, and
' Cancel sets it. Both buttons only hide the form, so the caller can still read its controls. The
' Add button creates a new group through a nested dialog and refreshes the destination list.
Option Strict Off
Option Explicit On
Friend Class frmImportRep
    Inherits System.Windows.Forms.Form

    Public Cancelled As Boolean
    Public GroupType As String
    Public mblnCubeDefMode As Boolean

    ''' <summary>
    ''' Setting True replaces "Report" with "Cube Def" in the caption of each Label directly in
    ''' Controls and in the title. Setting False restores nothing.
    ''' </summary>
    Public WriteOnly Property CubeDefMode() As Boolean
        Set(ByVal Value As Boolean)
            Dim ctl As System.Windows.Forms.Control
            
            mblnCubeDefMode = Value
            If mblnCubeDefMode Then
                For Each ctl In Controls
                    If TypeOf ctl Is System.Windows.Forms.Label Then
                        ctl.Text = Replace(ctl.Text, "Report", "Cube Def")
                    End If
                Next ctl
                Text = Replace(Text, "Report", "Cube Def")
            End If
        End Set
    End Property

	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		Dim sSQL As String
		Dim frmI As frmAddGroup
		Dim sMsg As String
		
		' Any failure below jumps to the handler, which disposes the nested form if it exists and
		' shows the error text.
		On Error GoTo cmdAdd_Click_Error
		
		frmI = New frmAddGroup
		If mblnCubeDefMode Then
            frmI.Text = Replace(frmI.Text, "Report Manager", "OLAP Manager")
        End If
		CentreFormOverForm(frmI, Me)
		With frmI
			.ShowDialog()
			
			If Not .Cancelled Then
				
				'create group
				sSQL = GData.GetInsertSQL("groups", New Object(){"name", "type"}, New Object(){"'" & Replace(.GroupName, "'", "''") & "'", "'" & Replace(GroupType, "'", "''") & "'"})
				GData.ExecTransaction((sSQL))
				
				'repopulate destination group
				PopulateComboBox(cboDestination, GData.GetDataRecordset("SELECT id, name FROM [groups] ORDER BY name"), True)
				
				cboDestination.Text = .GroupName
				
			Else
			End If
		End With
		
		frmI.Close()
		frmI.Dispose()
		frmI = Nothing
		
		Exit Sub
		
cmdAdd_Click_Error: 
		
		sMsg = Err.Description
		If Not frmI Is Nothing Then
			frmI.Dispose()
			frmI = Nothing
		End If
		MsgBox(GRES(sMsg), MsgBoxStyle.Exclamation, GRES.MSG_ERROR_TITLE_ADDINGIMPORTFOLDER)
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
		Me.Hide()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		' Checks run in order and stop at the first failure, leaving the form open: folder, then a
		' blank or whitespace-only name, then the connection.
		If cboDestination.SelectedIndex < 0 Then
			MsgBox(GRES.MSG_WARNING_REPORTIMPORT_SELECTFOLDER, MsgBoxStyle.Exclamation, GRES.MSG_WARNING_TITLE_REPORTIMPORT_SELECTFOLDER)
		ElseIf Trim(txtName.Text) <= "" Then 
			MsgBox(GRES.MSG_WARNING_REPORTIMPORT_ENTERREPORTNAME, MsgBoxStyle.Exclamation, GRES.MSG_WARNING_TITLE_REPORTIMPORT_ENTERREPORTNAME)
		Else
			
            ' A target connection is required only while its combo box is visible.
            If cboTargConn.Visible Then
                If cboTargConn.SelectedIndex < 0 Then
                    MsgBox(GRES.MSG_WARNING_REPORTIMPORT_SELECTCONNECTION, MsgBoxStyle.Exclamation, GRES.MSG_WARNING_TITLE_REPORTIMPORT_SELECTCONNECTION)
                Else
                    Cancelled = False
                    Me.Hide()
                End If
            Else
                Cancelled = False
                Me.Hide()
            End If

		End If
		
	End Sub
	Private Sub Form_Initialize_Renamed()
		mblnCubeDefMode = False
		
	End Sub
	
	''' <summary>
	''' Captions come from the resource object, overwriting designer text.
	''' </summary>
	Private Sub frmImportRep_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		lblName.Text = GRES.LABEL_REPORT_NAME
        lblCreatedBy.Text = GRES.LABEL_CREATEOR_CO
        lblSource.Text = GRES.LABEL_REP_CONT_SRC
        lblCreateAt.Text = GRES.LAB_CREATE_TIME
        lblTemplate.Text = GRES.LAB_ORIG_TEMP_NAME
        lblTemplateSize.Text = GRES.LAB_TEMPLATE_SIZE
        lblSourceConn.Text = GRES.LAB_ORIG_CONNECT_NAME
        lblSourceConType.Text = GRES.LAB_ORIG_CONNECT_TYPE
        lblTargConn.Text = GRES.LAB_TARGET_CONN
        lblTargConTyp.Text = GRES.LAB_TARGET_CONN_TYPE
        lblDestination.Text = GRES.LAB_REP_DESTINATION
        cmdAdd.Text = GRES.LAB_ADD_FOLDER
        cmdOK.Text = GRES.LAB_BUTTON_IMPORT
        cmdCancel.Text = GRES.LAB_BUTTON_CANCEL

	End Sub
End Class
