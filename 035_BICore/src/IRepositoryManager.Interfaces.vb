#Region " Option Statements "

Option Explicit On
Option Strict On

#End Region

#Region " IStringResourceFactory "
''' <summary>
''' Friend, so only this assembly sees it. Implementers must use the LangaugeCode spelling exactly,
''' or the member does not match.
''' </summary>
Friend Interface _IStringResourceFactory
    ''' <summary>
    ''' Write-only, so callers can set the language but never read it back.
    ''' </summary>
    WriteOnly Property LangaugeCode As String
    ''' <summary>
    ''' The text of the resource ObjectTypeID:ID in the current language, or MissingDefault.
    ''' </summary>
    Default ReadOnly Property Item(ObjectTypeID As String, ID As String, MissingDefault As String) As String
    ReadOnly Property RunningInSystemLocale As Boolean

End Interface
#End Region

#Region " IRepositoryManager "

''' <summary>
''' This is an internal Business Objects Repository Factory interface.
''' </summary>
Friend Interface _IRepositoryManager

    ''' <summary>
    ''' Sets the definition file
    ''' </summary>
    WriteOnly Property DefinitionFile() As String

    ''' <summary>
    ''' Sets or gets the path to the Business Object Repository
    ''' </summary>
    Property BasePath() As String

    Property UseCodeForSubFolder As Boolean
    ''' <summary>
    ''' Sets or gets the country code for the repository
    ''' </summary>
    Property RepositoryCode() As String

    ''' <summary>
    ''' Returns True if the repository currently exists
    ''' </summary>
    ReadOnly Property Exists() As Boolean

    ''' <summary>
    ''' Creates the repository
    ''' </summary>
    Sub Create()


    ''' <summary>
    ''' Returns the default repositories folder name
    ''' </summary>
    ReadOnly Property DefaultFolder() As String

End Interface

#End Region
