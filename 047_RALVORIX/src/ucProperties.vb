' Builds a vertical editing panel for an IAEditable object's fields and hands the field list back
' to that object when Save is clicked. Assigning EditObject calls ShowEdits, which disposes the
' old controls. It then adds, for each edit field, a caption label and an editor chosen by the
' field's EditControlType, followed by one Save button. Editors are also kept in mclnControls
' under their property names. Resizing the control stretches every child to the panel width.
Option Explicit On
Option Strict Off

Imports ALLIB
Imports FENVELIN

Public Class ucProperties
    Private mobjEdit As ALLIB.IAEditable
    ''' <summary>
    ''' Editors keyed by PropertyName; a VB Collection raises an ArgumentException on a duplicate
    ''' key, so two fields sharing a PropertyName stop the build. It is Nothing whenever no object
    ''' or no field list is shown.
    ''' </summary>
    Private mclnControls As Collection

    Public Property EditObject() As IAEditable
        Get
            EditObject = mobjEdit
        End Get
        Set(ByVal Value As IAEditable)
            ' The panel is rebuilt on every assignment, so assigning Nothing just empties it.
            mobjEdit = Value
            ShowEdits()
        End Set
    End Property

    Private Sub ShowEdits()
        Dim oCtl As Control
        Dim vTop As Long = 10
        Dim oEnt As ALLIB.IAEntity
        Dim oLbl As Label
        Dim oTxt As Object
        Dim oBtn As Button

        Me.SuspendLayout()

        ' Disposing a control removes it from Me.Controls, so index 0 keeps pointing at the next
        ' one until the collection is empty.
        Do While Me.Controls.Count > 0
            Me.Controls(0).Dispose()
        Loop
        Me.Controls.Clear()
        mclnControls = Nothing

        oEnt = mobjEdit
        If Not mobjEdit Is Nothing Then
            If Not (mobjEdit.EditFields Is Nothing) Then
                mclnControls = New Collection
                ' oTxt is declared As Object, so MyValue and Editable are bound at run time under
                ' Option Strict Off.
                For Each ofld As FENVELIN.CFieldPropertyMapExtended In mobjEdit.EditFields
                    Select Case ofld.EditControlType
                        Case GUIEditMethodEnum.FileBrowseEditTo
                            oTxt = New ucALFileBrowseToOld
                            oTxt.MyValue = mobjEdit.ValueField(ofld.PropertyName)
                        Case GUIEditMethodEnum.FileSaveBrowseTo
                            oTxt = New ucALFileBrowseToOld
                            oTxt.Editable = True
                            oTxt.MyValue = mobjEdit.ValueField(ofld.PropertyName)
                        Case GUIEditMethodEnum.FolderBrowseEditTo
                            oTxt = New ucALPathBrowseTo(CStr(mobjEdit.ValueField(ofld.PropertyName)), "Select Folder", False, False, False, "")
                            oTxt.Editable = True
                            oTxt.MyValue = mobjEdit.ValueField(ofld.PropertyName)
                        Case GUIEditMethodEnum.FolderBrowseTo
                            oTxt = New ucALPathBrowseTo
                            oTxt.MyValue = mobjEdit.ValueField(ofld.PropertyName)
                        Case GUIEditMethodEnum.DateBox
                            oTxt = New ucALDate
                            oTxt.MyValue = mobjEdit.ValueField(ofld.PropertyName)
                        Case GUIEditMethodEnum.DateTimeBox
                            oTxt = New ucALDateTime
                            oTxt.MyValue = mobjEdit.ValueField(ofld.PropertyName)
                        Case GUIEditMethodEnum.TimeBox
                            oTxt = New ucALTime
                            oTxt.MyValue = mobjEdit.ValueField(ofld.PropertyName)
                        ' Any other edit type gets a plain TextBox; Convert.ToString turns a
                        ' Nothing value into an empty string.
                        Case Else
                            oTxt = New TextBox
                            oTxt.Text = Convert.ToString(mobjEdit.ValueField(ofld.PropertyName))
                    End Select

                    oLbl = New Label
                    With oLbl
                        .Visible = True
                        ' A field without a FieldName is captioned "BLANK".
                        .Text = IIf(ofld.FieldName Is Nothing, "BLANK", ofld.FieldName)
                        .Top = vTop
                        .Left = 10
                        ' Width leaves three margins, e.g. Me.Width 300 with Left 10 gives 270.
                        .Width = Me.Width - (3 * .Left)
                    End With
                    ' Each field takes 50 pixels: the label sits at vTop and the editor 25 below.
                    ' The first field's label is at 10 and its editor at 35; the second field's
                    ' label is at 60.
                    vTop = vTop + 25
                    Me.Controls.Add(oLbl)

                    With oTxt
                        ' Editors stay hidden until the loop at the end of the build shows every
                        ' control at once.
                        .Visible = False
                        .Top = vTop
                        .Left = 10
                        .Width = Me.Width - (3 * .Left)
                    End With
                    Me.Controls.Add(oTxt)
                    mclnControls.Add(oTxt, ofld.PropertyName)
                    vTop = vTop + 25
                Next

                ' The button goes below the last editor, e.g. at 110 for two fields.
                oBtn = New Button
                With oBtn
                    .Visible = False
                    .Top = vTop
                    .Left = 10
                    .Width = Me.Width - (3 * .Left)
                    .BackColor = Color.AliceBlue
                    .Text = "Save"
                End With

                Me.Controls.Add(oBtn)

                ' Each rebuild creates a fresh button; the previous one was disposed together with
                ' its handler target.
                AddHandler oBtn.Click, AddressOf Me.btnSave_Click

                For Each oCtl In Me.Controls
                    oCtl.Visible = True
                Next
            End If
        End If
        ' ResumeLayout(True) applies the layout that was deferred while controls were added.
        Me.ResumeLayout(True)
    End Sub

    Private Sub ucProperties_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    ''' <summary>
    ''' Resize uses two margins, so a 300-wide panel gives children 280 pixels, not the 270 set at
    ''' build time.
    ''' </summary>
    Private Sub ucProperties_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        For Each ctl As Control In Me.Controls
            ctl.Width = Me.Width - (2 * ctl.Left)
        Next
    End Sub

    Protected Overrides Sub OnPaint(ByVal pe As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(pe)
    End Sub

    ''' <summary>
    ''' This button exists only when EditObject and its EditFields were non-null at build time, and
    ''' it passes that same EditFields array to Update.
    ''' </summary>
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim ofld As CFieldPropertyMap
        Dim ofld2() As CFieldPropertyMap
        ofld2 = EditObject.EditFields
        For Each ofld In ofld2
        Next
        EditObject.Update(ofld2)
    End Sub
End Class
