Imports FENVELIN

' The entity contracts the explorer tree, the property editor and the background jobs work with.
Namespace Global.ALLIB

    ''' <summary>
    ''' An object shown as a node of the explorer tree: its identity, its parent and its children.
    ''' </summary>
    Public Interface IAEntity
        Property Parent() As IAEntity
        ReadOnly Property Children() As IEnumerable
        ReadOnly Property ClsID() As String
        ReadOnly Property Name() As String
        Property UniqueIdentifier() As Object
        ReadOnly Property TypeName() As String
        ReadOnly Property TypeKEY() As String
        Property ConnectionString() As String
    End Interface

    ''' <summary>
    ''' An entity whose children can be narrowed by a criteria text before they are read.
    ''' </summary>
    Public Interface IAFilterChildren
        ReadOnly Property CanBeFiltered() As Boolean
        Property FilterCriteria() As String
    End Interface

    ''' <summary>
    ''' An entity offering named methods: MethodCallList holds the names ExecMethod takes,
    ''' MethodDescList the menu texts, index for index.
    ''' </summary>
    Public Interface IACustomMethods
        ReadOnly Property MethodCallList() As Array
        ReadOnly Property MethodDescList() As Array
        Sub ExecMethod(ByVal MethodName As String)
    End Interface

    ''' <summary>
    ''' An entity whose fields are edited in ucProperties.
    ''' </summary>
    Public Interface IAEditable
        ReadOnly Property EditFields() As CFieldPropertyMap()
        Function ValueField(ByVal PropertyName As String) As Object
        Sub Update(ByVal Fields() As CFieldPropertyMap)
    End Interface

    ''' <summary>
    ''' Base of the entity classes. ClsID defaults to the class's ProgId, or its full name, so that
    ''' AEntityNodeObject can create the class again from a tree node's tag.
    ''' </summary>
    Public MustInherit Class ALInheritableBase
        Implements IAEntity

        Private mobjParent As IAEntity
        Private mobjUniqueIdentifier As Object
        Private mstrConnectionString As String = ""

        Public Overridable Property Parent() As IAEntity Implements IAEntity.Parent
            Get
                Return mobjParent
            End Get
            Set(ByVal Value As IAEntity)
                mobjParent = Value
            End Set
        End Property

        Public Overridable ReadOnly Property Children() As IEnumerable Implements IAEntity.Children
            Get
                Return Nothing
            End Get
        End Property

        Public Overridable ReadOnly Property ClsID() As String Implements IAEntity.ClsID
            Get
                Dim attProgId() As Object = Me.GetType.GetCustomAttributes(GetType(System.Runtime.InteropServices.ProgIdAttribute), False)
                If attProgId.Length > 0 Then Return CType(attProgId(0), System.Runtime.InteropServices.ProgIdAttribute).Value
                Return Me.GetType.FullName
            End Get
        End Property

        Public MustOverride ReadOnly Property Name() As String Implements IAEntity.Name

        Public Overridable Property UniqueIdentifier() As Object Implements IAEntity.UniqueIdentifier
            Get
                Return mobjUniqueIdentifier
            End Get
            Set(ByVal Value As Object)
                mobjUniqueIdentifier = Value
            End Set
        End Property

        Public Overridable ReadOnly Property TypeName() As String Implements IAEntity.TypeName
            Get
                Return Me.GetType.Name
            End Get
        End Property

        Public Overridable ReadOnly Property TypeKEY() As String Implements IAEntity.TypeKEY
            Get
                Return Me.GetType.Name
            End Get
        End Property

        Public Overridable Property ConnectionString() As String Implements IAEntity.ConnectionString
            Get
                Return mstrConnectionString
            End Get
            Set(ByVal Value As String)
                mstrConnectionString = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' An entity that holds resources (a connection, a reader) released by Dispose.
    ''' </summary>
    Public MustInherit Class ALEntity
        Inherits ALInheritableBase
        Implements IDisposable

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    ''' <summary>
    ''' Makes the entity a tree node stands for: BaseType names its class (ProgId or full name),
    ''' UniqueIdentifier its key.
    ''' </summary>
    Public Class AEntityNodeObject
        Public UniqueIdentifier As Object
        Public BaseType As String

        Public Function Item(ByVal ConnectionString As String) As IAEntity
            Dim objEntity As IAEntity = Nothing
            For Each asmLoaded As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
                For Each typCandidate As Type In asmLoaded.GetExportedTypes()
                    If typCandidate.FullName = BaseType OrElse Array.Exists(typCandidate.GetCustomAttributes(GetType(System.Runtime.InteropServices.ProgIdAttribute), False), Function(a) CType(a, System.Runtime.InteropServices.ProgIdAttribute).Value = BaseType) Then
                        objEntity = CType(Activator.CreateInstance(typCandidate), IAEntity)
                        Exit For
                    End If
                Next
                If objEntity IsNot Nothing Then Exit For
            Next
            If objEntity Is Nothing Then objEntity = CType(CreateObject(BaseType), IAEntity)
            objEntity.ConnectionString = ConnectionString
            objEntity.UniqueIdentifier = UniqueIdentifier
            Return objEntity
        End Function
    End Class

End Namespace
