''' <summary>
''' Holds one drilldown name/value pair fixed at construction; AddParameter creates each one, and
''' Execute passes the collected list to the drilldown report query.
''' </summary>
Public Class TransactionDrillDownParameter
    Private mstrName As String
    Private mstrValue As String

    Friend Sub New(name As String, value As String)
        mstrName = name
        mstrValue = value
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return mstrName
        End Get
    End Property

    Public ReadOnly Property Value As String
        Get
            Return mstrValue
        End Get
    End Property

End Class
