''' <summary>
''' Wraps a jagged array of T with stored lower and upper bounds for two dimensions behind a
''' two-index default property; the constructor starts it empty.
''' </summary>
Public Class VB2DArray(Of T)

	Dim lowerBoundD1 As Integer
	Dim upperBoundD1 As Integer
	Dim lowerBoundD2 As Integer
	Dim upperBoundD2 As Integer

	Dim wrapped As T()()

	Public Sub New()
		ReDim wrapped(-1)
	End Sub

	Public ReadOnly Property Length As Integer
		Get

		End Get
	End Property

	Default Public Property ItemAt(ByVal i As Integer, ByVal j As Integer) As Object

		Get
			Dim tmp As Object

			Dim q As Integer = 0

		End Get

		Set(ByVal Value As Object)
		End Set
	End Property

End Class
