' Handles focus movement and edit caching for the form's property-editing controls. When the large
' text editor loses focus, it hides itself and makes the update button the default. In tab mode it
' may also move focus to the neighbouring property control in tab order. Text changes in the
' plain, decimal and digit fields copy the text into the current-edit entry keyed by the control's
' Tag and set MyDataChanged, unless mblnNotInEdit is set. mblnHandledtxtEditBigLeave is set after
' every leave, so a later leave moves focus only if that flag has been cleared again.
Partial Friend Class frmIxsaNixAdmin

    Inherits System.Windows.Forms.Form

    Private Sub txtEditBig_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtEditBig.Leave
        ' The modifier state is read at once. Only Shift alone counts, so Ctrl+Shift moves
        ' forward, not back.
        Dim Shift As Boolean = System.Windows.Forms.Control.ModifierKeys = System.Windows.Forms.Keys.Shift

        txtEditBig.Visible = False
        If Microsoft.VisualBasic.Compatibility.VB6.Support.GetDefault(cmdUpdate) = False Then Microsoft.VisualBasic.Compatibility.VB6.Support.SetDefault(cmdUpdate, True)
        If mblnEditBigTab Then
            ' If focus has already landed on a control whose name starts with an underscore, focus
            ' is not moved away from it.
            Dim IgnoreCreatingFakeControl = Me.ActiveControl IsNot Nothing AndAlso Me.ActiveControl.Name.StartsWith("_")

            If mblnHandledtxtEditBigLeave = False AndAlso Not IgnoreCreatingFakeControl Then
                SetFocusToNextPropertyField(Shift)
            End If
        End If
        Shift = False
        mblnHandledtxtEditBigLeave = True
    End Sub

    Private Sub SetFocusToNextPropertyField(Optional previous As Boolean = False)
        Dim properties As New List(Of Control)
        ' The editor's Tag must hold a valid txtField index. That field's TabIndex is the
        ' reference point for choosing the next or previous control.
        Dim index As Integer = txtEditBig.Tag
        Dim tabindex As Integer = txtField(index).TabIndex


        ' Element 0 of each control array is never a candidate; only elements with index 1 and up
        ' are collected.
        For Each txt As Control In txtField
            If txtField.GetIndex(txt) > 0 Then properties.Add(txt)
        Next

        For Each txt As Control In txtFieldDecimal
            If txtFieldDecimal.GetIndex(txt) > 0 Then properties.Add(txt)
        Next

        For Each txt As Control In txtFieldDigits
            If txtFieldDigits.GetIndex(txt) > 0 Then properties.Add(txt)
        Next

        For Each txt As Control In txtFieldMulti
            If txtFieldMulti.GetIndex(txt) > 0 Then properties.Add(txt)
        Next

        For Each ctl As Control In chkField
            If chkField.GetIndex(ctl) > 0 Then properties.Add(ctl)
        Next
        For Each ctl As Control In cboField
            If cboField.GetIndex(ctl) > 0 Then properties.Add(ctl)
        Next
        For Each ctl As Control In cmdField
            If cmdField.GetIndex(ctl) > 0 Then properties.Add(ctl)
        Next
        For Each ctl As Control In picField
            If picField.GetIndex(ctl) > 0 Then properties.Add(ctl)
        Next
        For Each ctl As Control In rtfField
            If rtfField.GetIndex(ctl) > 0 Then properties.Add(ctl)
        Next
        For Each ctl As Control In rtfFieldMulti
            If rtfFieldMulti.GetIndex(ctl) > 0 Then properties.Add(ctl)
        Next
        Dim targetField As Object = Nothing
        If previous Then
            ' Example: with a reference TabIndex of 5 and candidates at 3, 4 and 7, previous picks
            ' 4 and next picks 7. If nothing lies on that side, the result is Nothing and focus
            ' stays put.
            targetField = properties.OrderBy(Function(c) c.TabIndex).Where(Function(c) c.TabIndex < tabindex).LastOrDefault()
        Else
            targetField = properties.OrderBy(Function(c) c.TabIndex).Where(Function(c) c.TabIndex > tabindex).FirstOrDefault()
        End If


        If Not targetField Is Nothing Then
            ' targetField is typed Object, so Select and Focus are late-bound calls.
            targetField.Select()
            targetField.Focus()
        End If
    End Sub

    Private Sub txtField_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtField.TextChanged
        On Error GoTo Exit_Renamed
        ' This second On Error replaces the first, so errors go to Err_Renamed.
        On Error GoTo Err_Renamed

        If Not mblnNotInEdit Then
            Status(GLL("STAT_CACHING_CHANGES", Nothing), False, False, False)
            ' The sender's Tag is the key of its entry in mclnCurrentEdit, and the raw text is
            ' stored as that entry's value.
            mclnCurrentEdit.Item(CInt(eventSender.Tag)).value = eventSender.Text
            MyDataChanged = True
        End If
        Status("", False, False, False)
        Exit Sub

Err_Renamed:
        Dim intRes As Integer = AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False)
        ' A result of 3 leaves at once and 4 retries the failing statement. Any other result
        ' clears the status bar before leaving.
        Select Case intRes
            Case 3
                Exit Sub
            Case 4
                Resume
        End Select
        Status("", False, False, False)
Exit_Renamed:
    End Sub

    Private Sub txtFieldDecimal_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldDecimal.TextChanged
        ' The array index is used to get the same control back typed, so its Tag and Text can be
        ' read.
        Dim Index As Short = txtFieldDecimal.GetIndex(eventSender)

        On Error GoTo Err_Renamed

        If Not mblnNotInEdit Then
            Status(GLL("STAT_CACHING_CHANGES", Nothing), False, False, False)
            mclnCurrentEdit.Item(CInt(txtFieldDecimal(Index).Tag)).value = txtFieldDecimal(Index).Text
            MyDataChanged = True
        End If
        Status("", False, False, False)
        Exit Sub

Err_Renamed:
        Dim intRes As Integer = AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False)
        Select Case intRes
            Case 3
                Exit Sub
            Case 4
                Resume
        End Select
        Status("", False, False, False)

    End Sub

    Private Sub txtFieldDigits_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtFieldDigits.TextChanged
        Dim Index As Short = txtFieldDigits.GetIndex(eventSender)

        On Error GoTo Err_Renamed

        If Not mblnNotInEdit Then
            Status(GLL("STAT_CACHING_CHANGES", Nothing), False, False, False)
            mclnCurrentEdit.Item(CInt(txtFieldDigits(Index).Tag)).value = txtFieldDigits(Index).Text
            MyDataChanged = True
        End If
        Status("", False, False, False)
        Exit Sub

Err_Renamed:
        Dim intRes As Integer = AppEventErrorHandler(Err.Number, Err.Source, Err.Description, Err.HelpFile, Err.HelpContext, False)
        Select Case intRes
            Case 3
                Exit Sub
            Case 4
                Resume
        End Select
        Status("", False, False, False)

    End Sub
End Class
