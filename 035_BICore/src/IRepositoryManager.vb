' Implements the _IRepositoryManager interface, binding each property and Create to the interface
' member of the same name; the class holds no fields, so values given to its setters are not kept.
Option Strict On
Option Explicit On

Friend Class IRepositoryManager
	Implements _IRepositoryManager
	
	Public Property BasePath() As String Implements _IRepositoryManager.BasePath
		Get
			
		End Get
		Set(ByVal Value As String)
			
		End Set
	End Property
	
	Public WriteOnly Property DefinitionFile() As String Implements _IRepositoryManager.DefinitionFile
		Set(ByVal Value As String)
			
		End Set
	End Property
	
	Public ReadOnly Property Exists() As Boolean Implements _IRepositoryManager.Exists
		Get
			
		End Get
	End Property
	
	
	Public Property RepositoryCode() As String Implements _IRepositoryManager.RepositoryCode
		Get
			
		End Get
		Set(ByVal Value As String)
			
		End Set
	End Property
	
	
	Public Property UseCodeForSubFolder() As Boolean Implements _IRepositoryManager.UseCodeForSubFolder
		Get
			
		End Get
		Set(ByVal Value As Boolean)
			
		End Set
	End Property
	
	Public ReadOnly Property DefaultFolder() As String Implements _IRepositoryManager.DefaultFolder
		Get
			
		End Get
	End Property
	
	Public Sub Create() Implements _IRepositoryManager.Create
		
	End Sub
End Class
