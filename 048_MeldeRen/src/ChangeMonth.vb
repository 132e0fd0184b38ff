Namespace Global.Evdavia.XLBI

    ''' <summary>
    ''' The month (period) up to which a workbook's layouts take their balances. It is kept as the
    ''' period number in the workbook name XLGENIE_GLOBAL_CURRENT_PERIOD, which the rendered
    ''' formulas read; a workbook without the name stands at the current calendar month.
    ''' </summary>
    Public Class ChangeMonth

        Private Const CURRENT_PERIOD_NAME As String = "XLGENIE_GLOBAL_CURRENT_PERIOD"
        Private ReadOnly _book As Object

        Public Sub New(ByVal TheBook As Object)
            _book = TheBook
        End Sub

        ''' <summary>
        ''' The twelve month names, in period order.
        ''' </summary>
        Public ReadOnly Property Months As List(Of String)
            Get
                Return Globalization.CultureInfo.CurrentCulture.DateTimeFormat.MonthNames.Take(12).ToList()
            End Get
        End Property

        ''' <summary>
        ''' Setting a name that is not one of Months throws, and the workbook keeps its month.
        ''' </summary>
        Public Property CurrentMonth As String
            Get
                Dim period As Integer = Now.Month
                Try
                    period = CInt(CStr(_book.Names.Item(CURRENT_PERIOD_NAME).RefersToR1C1).TrimStart("="c))
                Catch ex As Exception
                End Try
                Return Months(period - 1)
            End Get
            Set(ByVal value As String)
                Dim period As Integer = Months.IndexOf(value) + 1
                If period = 0 Then Throw New ArgumentException("'" & value & "' is not a month.")
                Try
                    _book.Names.Item(CURRENT_PERIOD_NAME).RefersToR1C1 = "=" & period
                Catch ex As Exception
                    _book.Names.Add(Name:=CURRENT_PERIOD_NAME, RefersToR1C1:="=" & period)
                End Try
            End Set
        End Property

    End Class

End Namespace
