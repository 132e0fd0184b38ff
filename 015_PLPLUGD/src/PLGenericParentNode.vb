''' <summary>
''' Shows a fixed tree node whose only row is its own name, with one level of generic database
''' records hanging under it. GenericInstantiate must be called first, because Refresh builds the
''' row from the stored name and Children builds the child from the stored child type and name.
''' Refresh replaces any earlier recordset with an in-memory one holding id 1 and the name, so ID,
''' Name, SSeek and navigation all work against that row. Children creates a PLGenericChild once,
''' sets its Parent only after instantiating it, and returns the cached instance. Adding children
''' and custom methods use the same shared routines as the child class, keyed by this node's type.
''' </summary>
Public Class PLGenericParentNode
    Implements PLLIB.IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDisplay
    Implements PLLIB.IAddChildren
    Implements PLLIB.ISnapDetails
    Implements PLLIB.ICustomMethods
    Implements PLLIB.IDescribeMyChildren

    ''' <summary>
    ''' In-memory recordset built by Refresh, Nothing until then.
    ''' </summary>
    Private rstData As ADOR.Recordset
    Private moParent As PLLIB.IBrowsable
    ''' <summary>
    ''' Child node, built on the first Children read and cached.
    ''' </summary>
    Private moChildren As PLLIB.IBrowsable
    Private mlngExplorerLevel As Integer
    Private mstrDescribeChildren As String
    Private mstrChildName As String
    Private mstrName As String
    Private mstrTypeKey As String
    Private mstrTypeName As String
    Private mstrChildTypeKey As String

    ''' <summary>
    ''' Only stores the values; no SQL or recordset is built here.
    ''' </summary>
    Public Sub GenericInstantiate(Name As String, ChildName As String,
                         TypeKey As String, TypeName_Renamed As String,
                         ChildTypeKey As String)

        mstrChildName = ChildName
        mstrName = Name
        mstrTypeKey = TypeKey
        mstrTypeName = TypeName_Renamed
        mstrChildTypeKey = ChildTypeKey
    End Sub
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        If Not (rstData Is Nothing) Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub

    Private Function pvwIAddChildren_UserAdd() As Object Implements PLLIB.IAddChildren.UserAdd


        ' Adds records of the child type under this node.
        Return GenericAddChildren_UserAdd(Me, mstrChildTypeKey, mstrChildName)

    End Function

    Private ReadOnly Property pvwIBrowsable_BOF() As Boolean Implements PLLIB.IBrowsable.BOF

        Get

            Return rstData.BOF

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children

        Get
            Dim lobjGeneric As PLGenericChild
            If moChildren Is Nothing Then
                moChildren = New PLGenericChild
                lobjGeneric = moChildren
                ' Called without child lists, so the child has no further levels. Parent is still
                ' unset here, so the child's SQL is built with -1 and no link field, and without a
                ' ParentLinkField its Refresh applies no parent filter.
                lobjGeneric.GenericInstantiate(mstrChildName, mstrChildTypeKey, mstrChildTypeKey)
            End If
            ' Set on every read, so the cached child always points back to this node.
            moChildren.Parent = Me
            Return moChildren
        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_Index(Name As String) As Object Implements PLLIB.IBrowsable.Item

        Get

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_EOF() As Boolean Implements PLLIB.IBrowsable.EOF

        Get

            Return rstData.EOF

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_ID() As Integer Implements PLLIB.IBrowsable.ID

        Get

            ' Always 1 after Refresh, the only row this node holds.
            Return rstData.Fields("ID").Value

        End Get
    End Property


    Private Property Level() As Integer Implements PLLIB.IBrowsable.Level

        Get

            Return mlngExplorerLevel

        End Get
        Set(Value As Integer)

            mlngExplorerLevel = Value

        End Set
    End Property


    Private ReadOnly Property pvwIBrowsable_Name() As String Implements PLLIB.IBrowsable.Name

        Get

            Return rstData.Fields("Name").Value

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_NoData() As Boolean Implements PLLIB.IBrowsable.NoData

        Get

            Return rstData.EOF And rstData.BOF

        End Get
    End Property


    Private Property pvwIBrowsable_Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent

        Get

            Return moParent

        End Get
        Set(Value As PLLIB.IBrowsable)

            moParent = Value

        End Set
    End Property


    Private ReadOnly Property pvwIBrowsable_RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData

        Get

            Return rstData

        End Get
    End Property


    Private ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY

        Get

            Return mstrTypeKey

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_TypeName() As String Implements PLLIB.IBrowsable.TypeName

        Get

            Return mstrTypeName

        End Get
    End Property


    Private ReadOnly Property PLLIB_ICustomMethods_MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList

        Get
            ' Methods are looked up by this node's own type key.
            Return PLPLUGD.GenericMethodCallList(Me.TypeKEY)

        End Get
    End Property

    Private ReadOnly Property PLLIB_ICustomMethods_MethodDescList() As Object Implements PLLIB.ICustomMethods.MethodDescList

        Get
            Return PLPLUGD.GenericMethodCallListdesc(Me.TypeKEY)

        End Get
    End Property
    Private ReadOnly Property PLLIB_ICustomMethods_Item(Key As String) As stdole.StdPicture Implements PLLIB.ICustomMethods.Item

        Get
            ' The null-conditional means an unknown key passes Nothing to the converter instead of
            ' raising here.
            Return CType(AxHostConverter.ImageToPictureDisp(TryGetIcon(Key)?.ToBitmap), stdole.StdPicture)

        End Get
    End Property

    Private ReadOnly Property PLLIB_ICustomMethods_UsesToolbar() As System.Boolean Implements PLLIB.ICustomMethods.UsesToolbar

        Get
            Return False

        End Get
    End Property
    Private Property pvwIDescribeMyChildren_Description() As String Implements PLLIB.IDescribeMyChildren.Description
        Get
            Return mstrDescribeChildren
        End Get

        Set(Value As String)
            mstrDescribeChildren = Value
        End Set
    End Property
    Private ReadOnly Property pvwIDisplay_LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon

        Get

        End Get
    End Property


    Private ReadOnly Property pvwIDisplay_Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview

        Get

        End Get
    End Property


    Private ReadOnly Property pvwIDisplay_SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon

        Get

            Return TryGetIcon(Me.TypeKEY)

        End Get
    End Property


    Private ReadOnly Property pvwIEditable_EditFields() As Microsoft.VisualBasic.Collection Implements PLLIB.IEditable.EditFields

        Get

            ' Edit fields come from the shared routine keyed by this node's type.
            Return GetEditFieldsCollection(mstrTypeKey, Me)

        End Get
    End Property


    Private Property pvwISnapDetails_AutoRunRequested() As Boolean Implements PLLIB.ISnapDetails.AutoRunRequested

        Get

        End Get
        Set(Value As Boolean)

        End Set
    End Property


    Private ReadOnly Property pvwISnapDetails_CanClose() As Boolean Implements PLLIB.ISnapDetails.CanClose

        Get

            ' Always False, so the node never reports itself as closable.
            Return False

        End Get
    End Property


    Private WriteOnly Property pvwISnapDetails_ConnectionString() As String Implements PLLIB.ISnapDetails.ConnectionString

        Set(Value As String)

        End Set
    End Property


    Private ReadOnly Property pvwISnapDetails_Icon() As System.Drawing.Image Implements PLLIB.ISnapDetails.Icon

        Get

            Return TryGetIcon(mstrTypeKey).ToBitmap

        End Get
    End Property


    Private WriteOnly Property pvwISnapDetails_INIFile() As String Implements PLLIB.ISnapDetails.INIFile

        Set(Value As String)


        End Set
    End Property


    Private ReadOnly Property pvwISnapDetails_Title() As String Implements PLLIB.ISnapDetails.Title

        Get

            ' The title is the name given to GenericInstantiate.
            Return mstrName

        End Get
    End Property


    Private Sub pvwIBrowsable_MoveFirst() Implements PLLIB.IBrowsable.MoveFirst

        rstData.MoveFirst()

    End Sub


    Private Sub pvwIBrowsable_MoveLast() Implements PLLIB.IBrowsable.MoveLast

        rstData.MoveLast()

    End Sub


    Private Sub pvwIBrowsable_MoveNext() Implements PLLIB.IBrowsable.MoveNext

        rstData.MoveNext()

    End Sub


    Private Sub pvwIBrowsable_MovePrevious() Implements PLLIB.IBrowsable.MovePrevious


    End Sub


    Private Sub pvwIBrowsable_Refresh() Implements PLLIB.IBrowsable.Refresh
        ' All objects depend on the parent to be there.

        If moParent Is Nothing Then
            ' Level 0 at the root, otherwise one below the parent.
            Level = 0
        Else
            Level = moParent.Level + 1
        End If


        ' Closes the earlier recordset before it is replaced.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        ' Builds a disconnected recordset with columns id and name, adds one row with id 1 and
        ' this node's name, commits it and moves onto it, so the node always browses as exactly
        ' one record.
        rstData = New ADOR.Recordset
        With rstData
            .Fields.Append("id", ADOR.DataTypeEnum.adInteger)
            .Fields.Append("name", ADOR.DataTypeEnum.adVarChar, 100)
            .Open()
            .AddNew(New Object() {"id", "name"}, New Object() {1, mstrName})
            .UpdateBatch(ADOR.AffectEnum.adAffectAll)
            .MoveFirst()
        End With

    End Sub


    Private Function pvwIBrowsable_SSeek(ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek

        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        ' Refresh always leaves one row, so MoveFirst has a record to reach, and Find then
        ' succeeds only for ID 1.
        rstData.MoveFirst()
        rstData.Find(" ID = " & ID)
        pvwIBrowsable_SSeek = Not rstData.EOF

    End Function

    Private Sub pvwICustomMethods_ExecMethod(Name As Object) Implements PLLIB.ICustomMethods.ExecMethod

        ' Runs the named method through the shared handler, passing this node.
        GenericCustomMethod(CStr(Name), Me)


    End Sub

    Private Sub pvwIEditable_Update(Fields As Collection) Implements PLLIB.IEditable.Update

    End Sub

    Private Sub pvwISnapDetails_AutoRun() Implements PLLIB.ISnapDetails.AutoRun

    End Sub


End Class
