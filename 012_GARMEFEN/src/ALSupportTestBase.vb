''' <summary>
''' Base for named self-checks. A subclass puts its check in TestBody, which throws on failure, and
''' RunTest turns that into True or False while keeping the thrown exception. Up to two untyped
''' constructor parameters are left in Friend fields for TestBody to read.
''' </summary>
Public MustInherit Class ALSupportTestBase

	Private mstrName As String
	Public MustOverride Sub TestBody()

	Public Sub New(ByVal Name As String)
		mstrName = Name
	End Sub

	Friend mobjParam As Object
	Friend mobjParam2 As Object

	Public Sub New(ByVal Name As String, ByVal Param1 As Object)
		Me.New(Name)
		mobjParam = Param1
	End Sub

	Public Sub New(ByVal Name As String, ByVal Param1 As Object, ByVal Param2 As Object)
		Me.New(Name)
		mobjParam = Param1
		mobjParam2 = Param2
	End Sub

	Public ReadOnly Property Name() As String
		Get
			Return mstrName
		End Get
	End Property

	Public Function RunTest() As Boolean
		Dim blnOK As Boolean

		Try
			TestBody()
			blnOK = True
		Catch ex As Exception
			' Any exception type marks the test failed, and the caught object is what
			' FriendlyException returns unless a friendly one was set.
			Exception = ex
			blnOK = False
		End Try

		Return blnOK
	End Function

	Private mexFriendlyError As System.Exception
	Public Overridable Overloads Property FriendlyException() As System.Exception
		Get
			' Falls back to the raw Exception when no friendly one was set, so it stays Nothing
			' until a run fails.
			If mexFriendlyError Is Nothing Then
				Return Me.Exception
			Else
				Return mexFriendlyError
			End If
		End Get
		Set(value As Exception)
			mexFriendlyError = value
		End Set
	End Property

	Private mexError As System.Exception
	Public Property Exception() As System.Exception
		Get
			Return mexError
		End Get
		Set(value As Exception)
			mexError = value
		End Set
	End Property
End Class
