''' <summary>
''' Shows frmOptionSelector as a centred modal dialog for picking one or several options from
''' parallel ID and description arrays. The Integer-ID overloads box their IDs into an Object array
''' and delegate, so the form is built one way for both. The single-choice path relabels OK or
''' Cancel only when the given text differs, ignoring case, from those defaults. It returns
''' SelectedID, or -1 on cancel, so -1 cannot be told apart from an ID of -1. The multi-choice path
''' passes default ticks and returns the form's Boolean array, or Nothing on cancel. GetIndexArray
''' gives 0 to length-1, e.g. 3 gives {0,1,2}.
''' </summary>
Module modOptionSelector

    Public Function UserSelectOption(ByVal IDs() As Integer, ByVal Descs() As String, ByVal Caption As String,
                                    Optional ByVal LongCaption As String = "", Optional ByVal InfoHyperlink As String = "",
                                    Optional ByRef OKButtonText As String = "OK", Optional ByRef CancelButtonText As String = "Cancel") As Integer
        Return UserSelectOption(IDs.Select(Of Object)(Function(id As Integer) id).ToArray, Descs, Caption, LongCaption, InfoHyperlink, OKButtonText, CancelButtonText)
    End Function

    Public Function UserSelectOption(ByVal IDs() As Object, ByVal Descs() As String, ByVal Caption As String,
                                    Optional ByVal LongCaption As String = "", Optional ByVal InfoHyperlink As String = "",
                                    Optional ByRef OKButtonText As String = "OK", Optional ByRef CancelButtonText As String = "Cancel") As Object

        Dim objForm As frmOptionSelector

        objForm = New frmOptionSelector

        If UCase(OKButtonText) <> "OK" Then objForm.cmdOk.Text = OKButtonText
        If UCase(CancelButtonText) <> "CANCEL" Then objForm.cmdCancel.Text = CancelButtonText

        objForm.Build(IDs, Descs, Caption, LongCaption, False, Nothing, InfoHyperlink)
        objForm.StartPosition = FormStartPosition.CenterScreen
        objForm.ShowDialog()
        If objForm.Cancelled Then
            UserSelectOption = -1
        Else
            UserSelectOption = objForm.SelectedID
        End If

        objForm.Dispose()
        objForm = Nothing

    End Function

    Public Function GetIndexArray(ByVal length As Integer) As Integer()
        Dim arr(length - 1) As Integer
        For i As Integer = 0 To length - 1
            arr(i) = i
        Next
        Return arr
    End Function

    Public Function UserSelectOptionMulti(ByVal IDs() As Integer, ByVal Descs() As String, ByVal Caption As String,
                                    Optional ByVal LongCaption As String = "",
                                    Optional ByVal MultiSelectDefaults() As Boolean = Nothing, Optional ByVal InfoHyperlink As String = "") As Boolean()
        Return UserSelectOptionMulti(IDs.Select(Of Object)(Function(id As Integer) id).ToArray, Descs, Caption, LongCaption, MultiSelectDefaults, InfoHyperlink)
    End Function

    Public Function UserSelectOptionMulti(ByVal IDs() As Object, ByVal Descs() As String, ByVal Caption As String,
                                    Optional ByVal LongCaption As String = "",
                                    Optional ByVal MultiSelectDefaults() As Boolean = Nothing, Optional ByVal InfoHyperlink As String = "") As Boolean()

        Dim objForm As frmOptionSelector

        objForm = New frmOptionSelector

        objForm.Build(IDs, Descs, Caption, LongCaption, True, MultiSelectDefaults, InfoHyperlink)
        objForm.StartPosition = FormStartPosition.CenterScreen

        objForm.ShowDialog()
        If objForm.Cancelled Then
            UserSelectOptionMulti = Nothing
        Else
            UserSelectOptionMulti = objForm.MultiSelectedOptions
        End If

        objForm.Dispose()
        objForm = Nothing

    End Function

End Module
