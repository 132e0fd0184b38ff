' Works out where a repository folder lives and lets callers check for it and create it. The
' folder path is rebuilt on every read of DefaultFolder from the base path, the repository code
' and the subfolder flag, so changing any of these moves the folder that Exists and Create act on.
' The definition file path is kept only when that file exists.
Option Strict Off
Option Explicit On
Friend Class CRaltazaRepositoryManager
	Implements _IRepositoryManager
	
	Private mstrBasePath As String
	Private mstrDefinitionFile As String
	Private mblnUseCodeForSubFolder As Boolean
	Private mstrCode As String
	
	''' <summary>
	''' An empty base path makes DefaultFolder fall back to the application's Repositories folder.
	''' </summary>
	Private Sub Class_Initialize_Renamed()
		mstrBasePath = ""
		mstrDefinitionFile = ""
		mblnUseCodeForSubFolder = True
	End Sub
	Public Sub New()
		MyBase.New()
		Class_Initialize_Renamed()
       End Sub
#Region "IRepositoryManager"
	Private Property _IRepositoryManager_BasePath As String Implements _IRepositoryManager.BasePath

		Set(value As String)
			mstrBasePath = value
		End Set
		Get
			Return mstrBasePath
		End Get
	End Property
	
	Private Property _IRepositoryManager_RepositoryCode As String Implements _IRepositoryManager.RepositoryCode
		Get
			
			_IRepositoryManager_RepositoryCode = mstrCode
			
		End Get
		Set(value As String)
			
			mstrCode = value
			
		End Set
	End Property
	
       Private WriteOnly Property _IRepositoryManager_DefinitionFile As String Implements _IRepositoryManager.DefinitionFile
           Set(value As String)
               ' A path that fails DoesFileExist is ignored, and the previously stored value is
               ' kept.
               If DoesFileExist(value, True) Then
                   mstrDefinitionFile = value
               End If
           End Set
       End Property
	
	Private ReadOnly Property _IRepositoryManager_Exists As Boolean Implements _IRepositoryManager.Exists
		Get
			Return System.IO.Directory.Exists(_IRepositoryManager_DefaultFolder)
		End Get
	End Property
	
	Private Property _IRepositoryManager_UseCodeForSubFolder As Boolean Implements _IRepositoryManager.UseCodeForSubFolder

		Set(value As Boolean)
			mblnUseCodeForSubFolder = value
		End Set
		Get
			Return mblnUseCodeForSubFolder
		End Get
	End Property
	
	Private Sub _IRepositoryManager_Create() Implements _IRepositoryManager.Create
		' CreateDirectory also builds any missing parent folders and does nothing if the folder
		' already exists.
		System.IO.Directory.CreateDirectory(_IRepositoryManager_DefaultFolder)
	End Sub

	''' <summary>
	''' The base path (the program's Repositories folder when none is set), with the repository
	''' code as a subfolder when UseCodeForSubFolder is on.
	''' </summary>
	Private ReadOnly Property _IRepositoryManager_DefaultFolder As String Implements _IRepositoryManager.DefaultFolder
		Get
			' mstrBasePath > "" is true for any non-empty string. With no base path, the base
			' becomes the application folder followed by "Repositories".
			Dim strBase As String = IIf(mstrBasePath > "", mstrBasePath, WrapPath(My.Application.Info.DirectoryPath) & "Repositories")
			' With code "R1" and the flag on, "R1\" is appended to the wrapped base. An empty code
			' adds no subfolder even when the flag is on.
			Return WrapPath(strBase) & IIf(mblnUseCodeForSubFolder And mstrCode > "", mstrCode & "\", "")
		End Get
	End Property
#End Region 
End Class
