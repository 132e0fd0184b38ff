' Implements _IStringResourceFactory, exposing the interface's Item under the name ResourceString;
' no state is kept, so a code passed to LangaugeCode has no effect on later lookups.
Option Strict Off
Option Explicit On

Friend Class IStringResourceFactory
	Implements _IStringResourceFactory
	
	Public WriteOnly Property LangaugeCode() As String Implements _IStringResourceFactory.LangaugeCode
		Set(ByVal Value As String)
			
		End Set
	End Property

    ''' <summary>
    ''' The interface's Item. It always returns Nothing and ignores MissingDefault.
    ''' </summary>
    Public ReadOnly Property ResourceString(ByVal ObjectTypeID As String, ByVal ID As String, ByVal MissingDefault As String) As String Implements _IStringResourceFactory.Item
        Get

        End Get
    End Property

    ''' <summary>
    ''' With an empty getter this returns the Boolean default, False.
    ''' </summary>
    Public ReadOnly Property RunningInSystemLocale() As Boolean Implements _IStringResourceFactory.RunningInSystemLocale
        Get

        End Get
    End Property
End Class
