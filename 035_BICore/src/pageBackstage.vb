Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Friend Class pageBackstage
	Inherits Form
	
	Private Sub btnBackup_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnBackup.ClickEvent
		' A new instance is created on each click only to reach its handler; this page never shows
		' it, so no state carries between clicks.
		Dim frmIxsaNixAdminInstance As New frmIxsaNixAdmin
		' The sender is Nothing, so the handler cannot rely on it.
		Call frmIxsaNixAdminInstance.mnuBackup_Click(Nothing, New System.EventArgs())

        'UPGRADE_NOTE: Object frmIxsaNixAdminInstance may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        frmIxsaNixAdminInstance = Nothing
	End Sub
	
	Private Sub btnChange_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnChange.ClickEvent
		Dim frmIxsaNixAdminInstance As New frmIxsaNixAdmin
		Call frmIxsaNixAdminInstance.mnuSwitchMetaData_Click(Nothing, New System.EventArgs())

        'UPGRADE_NOTE: Object frmIxsaNixAdminInstance may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        frmIxsaNixAdminInstance = Nothing
	End Sub
	
    Private Sub btnCompact_ClickEvent(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCompact.ClickEvent
        Dim frmIxsaNixAdminInstance As New frmIxsaNixAdmin
        Call frmIxsaNixAdminInstance.CompactMetaData()

        'UPGRADE_NOTE: Object frmIxsaNixAdminInstance may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        frmIxsaNixAdminInstance = Nothing
    End Sub
	
    ''' <summary>
    ''' Sets the translated captions, hides the Change section when unsupported, then pins the page
    ''' to the top and repositions its parent.
    ''' </summary>
    Private Sub pageBackstage_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim frmIxsaNixAdminInstance As New frmIxsaNixAdmin

        ' Each key comes with English text that matches the designer caption, so change both
        ' together when editing a caption.
        btnBackup.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_BUTTONBACKUP", "Backup")
        btnChange.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_BUTTONCHANGE", "Change")
        btnCompact.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_BUTTONCOMPACT", "Compact")

        lblMainHeading.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_METADATAOPTIONS", "Metadata Options")

        lblBackup.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_BACKUPHEADING", "Backup Metadata and Templates")
        lblBackupDescription.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_BACKUPDESCRIPTION", "You can backup the Metadata Repository which contains your reports and settings.")

        lblChange.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_CHANGEHEADING", "Change Metadata Repository")
        lblChangeDescription.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_CHANGEDESCRIPTION", "Load another Metadata Repository.")

        ' The Change button and both of its labels share one flag so the section is shown or
        ' hidden as a whole.
        btnChange.Visible = gIntegrator.FeatureSupport.ChangeRepositoryFolder
        lblChange.Visible = gIntegrator.FeatureSupport.ChangeRepositoryFolder
        lblChangeDescription.Visible = gIntegrator.FeatureSupport.ChangeRepositoryFolder

        lblCompact.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_COMPACTHEADING", "Compact Metadata Repository")
        lblCompactDescription.Text = frmIxsaNixAdminInstance.TranslateCommandBarTab("ID_FILE_COMPACTDESCRIPTION", "Compacting your Metadata can result in improved system performance. Depending on your usage levels it may be desirable to do this more often.")

        'UPGRADE_NOTE: Object frmIxsaNixAdminInstance may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        frmIxsaNixAdminInstance = Nothing

        Me.Top = 0 'Without this it sometimes started at 7115 twips from top

        Call MoveFileTabUp()
    End Sub
	
    Private Sub pageBackstage_Paint(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        Call MoveFileTabUp()
    End Sub

    Private Sub pageBackstage_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        ' Any error here, including one raised inside MoveFileTabUp, is skipped, so a resize never
        ' throws.
        On Error Resume Next

        ' With a scale of 454 over 454 pixels the height passes through unchanged, e.g. a client
        ' height of 600 gives 600.
        lblBackstageSeparator4.Height = VB6.ToPixelsUserHeight(Me.ClientRectangle.Height, 454, 454)

        If Me.IsHandleCreated Then Call MoveFileTabUp()
    End Sub

    ''' <summary>
    ''' Moves this form's parent window, not the form, to x 0 and y TitleBarHeight, with the form's
    ''' size in pixels.
    ''' </summary>
    Sub MoveFileTabUp()
        Call MoveWindow(GetParent(Me.Handle.ToInt32), 0, TitleBarHeight, Me.Width, Me.Height, True)
    End Sub

End Class
