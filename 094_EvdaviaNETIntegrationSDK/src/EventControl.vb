Imports Evdavia.NET.Integration.Interfaces

''' <summary>
''' Relays IEventControl calls to the parent Integrator's application event handler; as a
''' MarshalByRefObject it is reached by remoting callers through a proxy.
''' </summary>
<Serializable()> _
Public Class EventControl
    Inherits MarshalByRefObject
    Implements IEventControl

    Private moParent As Integrator

    ''' <summary>
    ''' Friend, so code in the same assembly can point this control at another Integrator after
    ''' construction; each Raise method reads Parent at call time.
    ''' </summary>
    Friend Property Parent() As Integrator
        Get
            Return moParent
        End Get
        Set(ByVal Value As Integrator)
            moParent = Value
        End Set
    End Property

    ''' <summary>
    ''' Parent must not be Nothing, or every Raise method fails with NullReferenceException.
    ''' </summary>
    Public Sub New(ByRef Parent As Integrator)
        ' Goes through the property setter, so the constructor and later reassignments share one
        ' storage field.
        Me.Parent = Parent
    End Sub

    ''' <summary>
    ''' Every Raise method forwards to the parent's AppEvents handler and passes False as its last
    ''' argument.
    ''' </summary>
    Public Sub RaiseBeforeInitialise() Implements Interfaces.IEventControl.RaiseBeforeInitialise
        ' Parent.Specifics.AppEvents is resolved on every call, so a replaced Specifics or
        ' AppEvents is picked up without rebuilding this object.
        Parent.Specifics.AppEvents.BeforeInitialise(False)
    End Sub

    Public Sub RaiseAfterInitialise() Implements Interfaces.IEventControl.RaiseAfterInitialise
        Parent.Specifics.AppEvents.AfterInitialise(False)
    End Sub

    ''' <summary>
    ''' Startup and shutdown events pass the run mode through unchanged, ahead of the fixed False
    ''' argument.
    ''' </summary>
    Public Sub RaiseBeforeStartup(ByVal Mode As eCoreRunMode) Implements IEventControl.RaiseBeforeStartup
        Parent.Specifics.AppEvents.BeforeStartup(Mode, False)
    End Sub

    Public Sub RaiseAfterStartup(ByVal Mode As eCoreRunMode) Implements IEventControl.RaiseAfterStartup
        Parent.Specifics.AppEvents.AfterStartup(Mode, False)
    End Sub

    Public Sub RaiseBeforeShutDown(ByVal Mode As eCoreRunMode) Implements IEventControl.RaiseBeforeShutDown
        Parent.Specifics.AppEvents.BeforeShutDown(Mode, False)
    End Sub

    Public Sub RaiseAfterShutDown(ByVal Mode As eCoreRunMode) Implements IEventControl.RaiseAfterShutDown
        Parent.Specifics.AppEvents.AfterShutDown(Mode, False)
    End Sub
End Class
