' Runs a dialog for stamp and creator options. OK and Cancel set the public Cancel flag and hide
' the form, so the caller can read the controls afterward. Load, each option button, and every
' edit of the creator text all call ToggleControls. ToggleControls enables only the text boxes
' whose option is selected and decides whether the two protection checkboxes are usable. The last
' user-chosen checkbox values are stored in fields and restored whenever protection becomes
' available again.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Friend Class frmStamp
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Read by the caller after the form hides: True after Cancel, False after OK.
    ''' </summary>
    Public Cancel As Boolean
    ''' <summary>
    ''' The last state the user gave each checkbox, kept so it can be put back after ToggleControls
    ''' has forced the boxes clear.
    ''' </summary>
    Dim blnLastContVal As Boolean
    Dim blnLastExprVal As Boolean
    ''' <summary>
    ''' True only while ToggleControls forces the checkboxes clear, so their handlers leave the
    ''' remembered values untouched.
    ''' </summary>
    Dim blnIgnoreEvent As Boolean

    Private Sub chkHideContIP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHideContIP.CheckStateChanged
        If blnIgnoreEvent = False Then
            blnLastContVal = (chkHideContIP.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub


    Private Sub chkHipeExprIP_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkHipeExprIP.CheckStateChanged
        If blnIgnoreEvent = False Then
            blnLastExprVal = (chkHipeExprIP.CheckState = System.Windows.Forms.CheckState.Checked)
        End If
    End Sub


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Cancel = True
        ' Hiding rather than closing keeps the form and its control values available to the
        ' caller.
        Me.Hide()
    End Sub


    Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Cancel = False
        Me.Hide()
    End Sub


    Private Sub frmStamp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ToggleControls()
    End Sub


    Private Sub optAnyone_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optAnyone.CheckedChanged
        ' CheckedChanged fires for the button losing its check as well as the one gaining it;
        ' testing Checked makes each switch run ToggleControls once.
        If eventSender.Checked Then
            ToggleControls()
        End If
    End Sub


    Private Sub optCreatorChange_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCreatorChange.CheckedChanged
        If eventSender.Checked Then
            ToggleControls()
        End If
    End Sub


    Private Sub optCreatorNoChange_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCreatorNoChange.CheckedChanged
        If eventSender.Checked Then
            ToggleControls()
        End If
    End Sub


    Private Sub optCreatorRemove_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCreatorRemove.CheckedChanged
        If eventSender.Checked Then
            ToggleControls()
        End If
    End Sub


    Private Sub optCreatorTakeover_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optCreatorTakeover.CheckedChanged
        If eventSender.Checked Then
            ToggleControls()
        End If
    End Sub


    Private Sub optStampAnyone_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStampAnyone.CheckedChanged
        If eventSender.Checked Then
            ToggleControls()
        End If
    End Sub


    Private Sub optStampCompany_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles optStampCompany.CheckedChanged
        If eventSender.Checked Then
            ToggleControls()
        End If
    End Sub


    Private Sub ToggleControls()
        txtStampCompany.Enabled = optStampCompany.Checked
        txtStampCompany.ReadOnly = Not optStampCompany.Checked
        ' Window colour when the box is editable, Control colour when greyed out; the same pattern
        ' applies to the creator text box below.
        txtStampCompany.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(IIf(optStampCompany.Checked, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control))))
        txtCreatorChange.Enabled = optCreatorChange.Checked
        txtCreatorChange.ReadOnly = Not optCreatorChange.Checked
        txtCreatorChange.BackColor = System.Drawing.ColorTranslator.FromOle(CInt(IIf(optCreatorChange.Checked, System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Window), System.Drawing.ColorTranslator.ToOle(System.Drawing.SystemColors.Control))))

        ' Text <= "" holds only for empty text, so "Change" with any typed name, such as "x",
        ' keeps protection available.
        If optCreatorRemove.Checked Or (optCreatorChange.Checked And txtCreatorChange.Text <= "") Then
            ' Without this flag, the unchecking below would overwrite the remembered values with
            ' False, and they would be lost when protection returns.
            blnIgnoreEvent = True
            chkHideContIP.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkHipeExprIP.CheckState = System.Windows.Forms.CheckState.Unchecked
            chkHideContIP.Enabled = False
            chkHipeExprIP.Enabled = False
            fraProtection.Enabled = False
            blnIgnoreEvent = False
        Else
            ' Here the handlers run normally but only store back the same values being restored.
            chkHideContIP.CheckState = IIf(blnLastContVal, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            chkHipeExprIP.CheckState = IIf(blnLastExprVal, System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)
            chkHideContIP.Enabled = True
            chkHipeExprIP.Enabled = True
            fraProtection.Enabled = True
        End If
    End Sub


    Private Sub txtCreatorChange_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCreatorChange.TextChanged
        ' Each keystroke re-evaluates, so typing the first character enables protection and
        ' clearing the text disables it.
        ToggleControls()
    End Sub
End Class
