' Declares a generator that builds SQL text from an untyped argument and carries an integer
' standard ID.
Option Strict Off
Option Explicit On

Interface _IJoinSyntax
	
	Function GenerateSQL(ByVal arrJoinInfo As Object) As String
	
	Property SQLStandardID() As Integer
	
End Interface
