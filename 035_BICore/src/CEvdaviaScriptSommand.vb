' Plain data holder describing one script command: its name, parameters, syntax text, description
' and example. Each value sits in a private field behind a read-write property that stores and
' returns it unchanged, with no validation.
Option Strict Off
Option Explicit On
Friend Class CEvdaviaScriptSommand
	
	Private mstrCommand As String
	Private mvntParameters As Object
	Private mstrSyntax As String
	Private mstrDescription As String
	Private mstrExample As String
	
	Public Property Command() As String
		Get
			Command = mstrCommand
		End Get
		Set(value As String)
			mstrCommand = value
		End Set
	End Property
	
	''' <summary>
	''' Typed as Object, so it can hold any value, including an array or Nothing.
	''' </summary>
	Public Property Parameters() As Object
		Get
			Parameters = mvntParameters
		End Get
		Set(value As Object)
			mvntParameters = value
		End Set
	End Property
	
	Public Property Syntax() As String
		Get
			Syntax = mstrSyntax
		End Get
		Set(value As String)
			mstrSyntax = value
		End Set
	End Property
	
	Public Property Description() As String
		Get
			Description = mstrDescription
		End Get
		Set(value As String)
			mstrDescription = value
		End Set
	End Property
	
	Public Property Example() As String
		Get
			Example = mstrExample
		End Get
		Set(value As String)
			mstrExample = value
		End Set
	End Property

End Class
