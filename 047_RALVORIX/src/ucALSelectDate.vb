Public Class ucALSelectDate
    Inherits ucInheritableSelectControl
#Region "Inherited ReadOnly Properties"
    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region
#Region "Inherited Methods"
    Public Overrides Sub SelectData()
        Dim myPickADate As New frmPickDate
        If myPickADate.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            ' The calendar date is taken only when the dialog is accepted. The format gives a two-digit
            ' day, the abbreviated month name from the current culture, and a four-digit year.
            MyBase.TextBox1.Text = myPickADate.MonthCalendar1.SelectionStart.ToString("dd MMM yyyy")
        End If
        ' The calendar must be read before Dispose.
        If myPickADate IsNot Nothing Then
            myPickADate.Dispose()
            myPickADate = Nothing
        End If
    End Sub
#End Region
#Region "Inherits"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal Caption As String)
        MyBase.New(Caption)
    End Sub
    Public Sub New(ByVal Caption As String, ByVal Value As String)
        MyBase.New(Caption, Value)
    End Sub
#End Region

End Class
