Imports Evdavia.NET.Integration.Interfaces

''' <summary>
''' Keeps the shell debug flag for IDebugSettings and a reference to its owning Integrator; as a
''' MarshalByRefObject, remoting hands callers a proxy to this instance rather than a copy.
''' </summary>
<Serializable()> _
Public Class Debug
    Inherits MarshalByRefObject
    Implements IDebugSettings

    Private mobjParent As Integrator
    ''' <summary>
    ''' Defaults to False until set through the IDebugSettings interface.
    ''' </summary>
    Private mblnShellDebugMode As Boolean

    ''' <summary>
    ''' ByRef only lets the constructor reassign the caller's variable; it stores the reference, so
    ''' this instance shares the caller's Integrator.
    ''' </summary>
    Public Sub New(ByRef Parent As Integrator)
        mobjParent = Parent
    End Sub

    Private Property Parent() As Integrator
        Get
            Return mobjParent
        End Get
        Set(ByVal Value As Integrator)
            mobjParent = Value
        End Set
    End Property


    ''' <summary>
    ''' Plain stored flag: setting it does nothing else, so any effect depends on code that reads
    ''' it.
    ''' </summary>
    Public Property ShellDebugMode() As Boolean Implements IDebugSettings.ShellDebugMode
        Get
            Return mblnShellDebugMode
        End Get
        Set(ByVal Value As Boolean)
            mblnShellDebugMode = Value
        End Set
    End Property

End Class
