''' <summary>
''' A user control with OK and Cancel buttons that records which one was pressed and raises a
''' matching event. Each click sets the OK and Cancel flags to opposite values and clears Waiting
''' before raising the event, so a handler reading the properties sees the final choice. When the
''' control is placed in a container, it walks up the parent chain to the nearest Form and registers
''' its buttons there. That makes Enter press OK and Escape press Cancel on that form.
''' </summary>
Public Class ucOKCancel

    Public Event CancelPressed()
    Public Event OKPressed()

    Private mblnCancel As Boolean
    Private mblnOK As Boolean
    Private mblnWaiting As Boolean

    Public ReadOnly Property Cancel() As Boolean
        Get
            Cancel = mblnCancel
        End Get
    End Property

    Public ReadOnly Property OK() As Boolean
        Get
            OK = mblnOK
        End Get
    End Property

    Public ReadOnly Property Waiting() As Boolean
        Get
            Waiting = mblnWaiting
        End Get
    End Property

    Private Sub OK_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        mblnCancel = False
        mblnOK = True
        mblnWaiting = False
        RaiseEvent OKPressed()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        mblnCancel = True
        mblnOK = False
        mblnWaiting = False
        RaiseEvent CancelPressed()
    End Sub

    Public ReadOnly Property OKButton() As Button
        Get
            OKButton = OK_Button
        End Get
    End Property

    Public ReadOnly Property CancelButton() As Button
        Get
            CancelButton = Cancel_Button
        End Get
    End Property

    Private Sub ucOKCancel_ParentChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ParentChanged
        Try

            Dim lngMax As Long
            Dim lngCount As Long
            Dim ctlParent As Control

            ' Only ten ancestors are examined: the count is checked before each test, so parents
            ' at depths 0 to 9 are tried, and a Form eleven levels up is never reached.
            lngMax = 10
            lngCount = 0

            ctlParent = Me.Parent

            Do While Not ctlParent Is Nothing
                If lngCount = lngMax Then
                    Exit Sub
                End If

                If TypeOf ctlParent Is Form Then
                    With CType(ctlParent, Form)
                        .AcceptButton = OK_Button
                        ' CancelButton here is this control's own property, which returns
                        ' Cancel_Button.
                        .CancelButton = CancelButton
                    End With

                    ' Stops at the nearest Form, so an outer form never takes these buttons over.
                    Exit Sub
                End If

                ctlParent = ctlParent.Parent
                lngCount = lngCount + 1
            Loop

        Catch ex As Exception

        End Try

    End Sub
End Class
