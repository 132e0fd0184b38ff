' Implements the ISecurityAssert contract so that it grants everything and stores nothing. Both
' assert methods return without raising, and both permission checks return True for any ID and
' action. The optimistic flags read True, the two matrices read Nothing, and every setter discards
' its value. It can stand in wherever an ISecurityAssert is required but no permission check
' should block the caller.
Imports PLLIB

Public Class CEmptySecurityAsserter
    Implements PLLIB.ISecurityAssert

#Region "Implementation of ISecurityAssert"

    ''' <summary>
    ''' Because neither assert method raises, a caller that relies on an assert to stop an action
    ''' continues unconditionally.
    ''' </summary>
    Private Sub AssertPermittedOCE(ByVal ID As Integer, ByVal ActionID As Object, Optional ByVal Name As String = "") Implements ISecurityAssert.AssertPermittedOCE
    End Sub

    Private Sub AssertPermittedFCE(ByVal ActionID As Object) Implements ISecurityAssert.AssertPermittedFCE
    End Sub

    ''' <summary>
    ''' The getter has no Return, so it yields the default for String, which is Nothing.
    ''' ControlObjectTypeID below likewise yields 0.
    ''' </summary>
    Private Property ControlObjectType() As String Implements PLLIB.ISecurityAssert.ControlObjectType
        Get
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Private Property OCEMatrix() As Object Implements PLLIB.ISecurityAssert.OCEMatrix
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)
        End Set
    End Property


    Private Property ControlObjectTypeID() As Integer Implements PLLIB.ISecurityAssert.ControlObjectTypeID
        Get
        End Get
        Set(ByVal Value As Integer)
        End Set
    End Property

    Private Property FCEMatrix() As Object Implements PLLIB.ISecurityAssert.FCEMatrix
        Get
            Return Nothing
        End Get
        Set(ByVal Value As Object)
            'This is just a matrix needed for the internal methods of CSecurity
        End Set
    End Property

    Private Property OptimisticFuncPermit() As Boolean Implements PLLIB.ISecurityAssert.OptimisticFuncPermit
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private Property OptimisticObjPermit() As Boolean Implements PLLIB.ISecurityAssert.OptimisticObjPermit
        Get
            Return True
        End Get
        Set(ByVal Value As Boolean)
        End Set
    End Property

    Private Function PermittedOCE(ByVal ID As Integer, ByVal ActionID As Object) As Boolean Implements ISecurityAssert.PermittedOCE
        Return True
    End Function


    Private Function PermittedFCE(ByVal ActionID As Object) As Boolean Implements ISecurityAssert.PermittedFCE
        Return True
    End Function

#End Region

End Class
