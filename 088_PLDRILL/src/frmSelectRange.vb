''' <summary>
''' A Windows form whose load handler sets its caption and its OK and Cancel button texts from
''' values on GRES.
''' </summary>
Friend Class frmSelectRange
    Inherits System.Windows.Forms.Form

    Private Sub frmSelectRange_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Text = GRES.SELECT_RANGE_HEADER
        cmdCancel.Text = GRES.BTNCANCEL
        cmdOk.Text = GRES.BTNOK
    End Sub

End Class
