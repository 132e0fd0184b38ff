''' <summary>
''' Presents one level of a tree of database records to a browser that works through the PLLIB
''' interfaces. GenericInstantiate sets the level's type key, its display name and its descendants'
''' keys. It must run after Parent and ParentLinkField are set, because it builds the refresh SQL
''' from the parent's ID at that moment. Refresh then opens an updateable recordset from that SQL,
''' filters it to the parent's rows and sorts it; navigation, ID, Name and TypeKEY all read that
''' recordset's current row. Children builds the next level from the remaining semicolon-separated
''' keys and caches it, so a chain such as "A;B" yields a grandchild of type B. Editing, deleting,
''' adding and custom methods go to shared module routines, each passed this object.
''' </summary>
Public Class PLGenericChild
    Implements PLLIB.IBrowsable
    Implements PLLIB.IAddChildren
    Implements PLLIB.IEditable
    Implements PLLIB.IDescribable
    Implements PLLIB.IDeletable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICustomMethods
    Implements PLLIB.IDescribeMyChildren
    Implements PLLIB.IDeleteOwnMessage

    ''' <summary>
    ''' Rows for this level, Nothing until Refresh first runs, so BOF, EOF, ID, Name, the moves and
    ''' TypeKEY with an append field all need Refresh beforehand.
    ''' </summary>
    Private rstData As ADOR.Recordset
    Private moParent As PLLIB.IBrowsable
    ''' <summary>
    ''' Next-level node, created on the first Children read and reused afterwards.
    ''' </summary>
    Private moChildren As PLLIB.IBrowsable
    ''' <summary>
    ''' Depth in the tree, set by Refresh to 0 without a parent, otherwise to the parent's level
    ''' plus one.
    ''' </summary>
    Private mlngExplorerLevel As Integer
    Private mstrDescribeChildren As String

    Private mblnUseConoleMsg As Boolean
    ''' <summary>
    ''' Type-specific delete prompt; GenericInstantiate sets mblnUseConoleMsg True when it is empty.
    ''' </summary>
    Private mstrDeleteMessage As String
    Private mstrSQL As String

    Private mstrName As String
    Private mstrTypeKey As String
    Private mstrTypeName As String
    Private mstrChildName As String
    Private mstrChildTypeKey As String
    ''' <summary>
    ''' Semicolon-separated type keys for the levels below the direct child, handed on when that
    ''' child is built.
    ''' </summary>
    Private mstrRemainingChildTypeKey As String
    Private mstrRemainingChildName As String
    ''' <summary>
    ''' Name of a recordset field whose current value TypeKEY appends to the type key.
    ''' </summary>
    Private mstrIconKeyApendField As String
    ''' <summary>
    ''' Column used both in the refresh SQL and in Refresh's filter to limit rows to the parent's
    ''' ID; it must be set before GenericInstantiate to reach the SQL.
    ''' </summary>
    Public ParentLinkField As String

    Public Sub GenericInstantiate(Name As String,
                                  TypeKey As String, TypeName_Renamed As String,
                                  Optional ChildName As String = "",
                                  Optional ChildTypeKey As String = "",
                                  Optional IconKeyApendField As String = "")
        ' Remove the next level from the type key, and return this level in this child.
        ' Return all the remaining levels.
        Dim lngPosit As Integer
        Dim lstrChildTypeKey As String
        Dim lstrChildName As String
        Dim lstrRemainingChildTypeKey As String
        Dim lstrRemainingChildName As String

        ' Each list is split at its first semicolon: "A;B;C" leaves "A" for the direct child and
        ' "B;C" for the levels below, while a string without a semicolon is all child and leaves
        ' nothing. Keys and names are split independently of each other.
        lngPosit = InStr(ChildTypeKey, ";")
        If lngPosit > 0 Then
            lstrChildTypeKey = Left(ChildTypeKey, lngPosit - 1)
            lstrRemainingChildTypeKey = Mid(ChildTypeKey, lngPosit + 1)
        Else
            lstrChildTypeKey = ChildTypeKey
            lstrRemainingChildTypeKey = ""
        End If
        lngPosit = InStr(ChildName, ";")
        If lngPosit > 0 Then
            lstrChildName = Left(ChildName, lngPosit - 1)
            lstrRemainingChildName = Mid(ChildName, lngPosit + 1)
        Else
            lstrChildName = ChildName
            lstrRemainingChildName = ""
        End If

        mstrDescribeChildren = lstrChildName

        ' Parent is read now, so a parent assigned after this call leaves the SQL built with -1
        ' and no link field.
        If Me.Parent Is Nothing Then
            mstrSQL = PLPLUGD.GetGenericObjectRefreshSQL(TypeKey, -1, "")
        Else
            mstrSQL = PLPLUGD.GetGenericObjectRefreshSQL(TypeKey, Me.Parent.ID, ParentLinkField)
        End If

        mstrDeleteMessage = PLPLUGD.GetGenericObjectDeleteMsg(TypeKey)
        ' String comparison, True when the delete message is empty, so the console's own prompt is
        ' used instead of DeleteMsg.
        mblnUseConoleMsg = mstrDeleteMessage <= ""
        mstrName = Name
        mstrTypeKey = TypeKey
        mstrTypeName = TypeName_Renamed
        mstrChildName = lstrChildName
        mstrChildTypeKey = lstrChildTypeKey
        mstrRemainingChildTypeKey = lstrRemainingChildTypeKey
        mstrRemainingChildName = lstrRemainingChildName
        mstrIconKeyApendField = IconKeyApendField
    End Sub

    Private Sub Class_Initialize_Renamed()

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


    ''' <summary>
    ''' Closes an open recordset and drops it, ignoring any error raised during the close.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        If Not (rstData Is Nothing) Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
    End Sub


    Private ReadOnly Property pvwIBrowsable_Index(Name As String) As Object Implements PLLIB.IBrowsable.Item

        Get

        End Get
    End Property


    Private ReadOnly Property PLLIB_ICustomMethods_MethodCallList() As Object Implements PLLIB.ICustomMethods.MethodCallList

        Get
            ' The list is chosen by TypeKEY, so an icon append field can change the available
            ' methods from row to row.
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
    Private ReadOnly Property pvwIBrowsable_BOF() As Boolean Implements PLLIB.IBrowsable.BOF

        Get

            Return rstData.BOF

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children

        Get
            Dim lobjAdd As PLRoleChild
            Dim lobjGeneric As PLGenericChild
            ' Three cases: a role child, withheld when IsReadOnlyRole reports this node read-only;
            ' a generic child of the first remaining type key; or Nothing when no child type was
            ' given.
            If mstrChildTypeKey = "PLRoleChild" Then
                If IsReadOnlyRole(Me) Then
                    Return Nothing
                Else
                    If moChildren Is Nothing Then
                        moChildren = New PLRoleChild
                        lobjAdd = moChildren
                        moChildren.Parent = Me
                    End If
                    Return moChildren
                End If
            ElseIf mstrChildTypeKey > "" Then
                If moChildren Is Nothing Then
                    ' Parent and ParentLinkField are assigned before GenericInstantiate so the
                    ' child's SQL links to this node's ID. The child's type name is its type key,
                    ' and its own child lists are this node's remaining keys and names.
                    moChildren = New PLGenericChild
                    lobjGeneric = moChildren
                    moChildren.Parent = Me
                    lobjGeneric.ParentLinkField = PLPLUGD.GetGenericParentKeyField(mstrChildTypeKey, mstrTypeKey)
                    lobjGeneric.GenericInstantiate(mstrChildName, mstrChildTypeKey, mstrChildTypeKey, mstrRemainingChildName, mstrRemainingChildTypeKey, "")
                End If
                ' Reassigned on every read, including for a cached child.
                moChildren.Parent = Me
                Return moChildren
            Else
                Return Nothing
            End If
        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_EOF() As Boolean Implements PLLIB.IBrowsable.EOF

        Get

            Return rstData.EOF

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_ID() As Integer Implements PLLIB.IBrowsable.ID

        Get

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

            ' A null Name column shows as "[NULL]" instead of failing.
            Return MapNull(rstData.Fields("Name").Value, "[NULL]")

        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_NoData() As Boolean Implements PLLIB.IBrowsable.NoData

        Get

            ' True only for an empty recordset, where ADO sets both BOF and EOF.
            Return rstData.EOF And rstData.BOF

        End Get
    End Property


    Private Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent

        Get

            Return moParent

        End Get
        Set(Value As PLLIB.IBrowsable)

            moParent = Value

        End Set
    End Property


    Private ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData

        Get

            Return rstData

        End Get
    End Property


    Private ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY

        Get
            Dim lstrTypeKey As String
            lstrTypeKey = mstrTypeKey
            ' Example: type key "X" with the append field holding "2" on the current row gives
            ' "X2", and a null value appends nothing. Because it reads the current row, it needs a
            ' refreshed, positioned recordset.
            If mstrIconKeyApendField > "" Then
                lstrTypeKey = lstrTypeKey & CStr(MapNull(Me.RawData.Fields(mstrIconKeyApendField).Value, ""))
            End If
            Return lstrTypeKey
        End Get
    End Property


    Private ReadOnly Property pvwIBrowsable_TypeName() As String Implements PLLIB.IBrowsable.TypeName

        Get

            Return mstrTypeName

        End Get
    End Property


    Private Property pvwIDeleteOwnMessage_UseConsoleMsg() As Boolean Implements PLLIB.IDeleteOwnMessage.UseConsoleMsg

        Get

            Return mblnUseConoleMsg

        End Get
        Set(Value As Boolean)

            mblnUseConoleMsg = Value

        End Set
    End Property


    Private ReadOnly Property pvwIDescribable_Description() As Object Implements PLLIB.IDescribable.Description

        Get

        End Get
    End Property


    Private ReadOnly Property pvwIDescribable_Explain() As Object Implements PLLIB.IDescribable.Explain

        Get

        End Get
    End Property


    Private ReadOnly Property pvwIDescribable_Help() As Object Implements PLLIB.IDescribable.Help

        Get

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

            ' The icon follows TypeKEY, so it can differ by row when an append field is set.
            Return TryGetIcon(Me.TypeKEY)

        End Get
    End Property


    Private ReadOnly Property pvwIEditable_EditFields() As Microsoft.VisualBasic.Collection Implements PLLIB.IEditable.EditFields

        Get

            ' Edit fields are keyed by the base type key, without the appended field value.
            Return GetEditFieldsCollection(mstrTypeKey, Me)

        End Get
    End Property

    ''' <summary>
    ''' A new SQL value only takes effect at the next Refresh.
    ''' </summary>
    Public Property SQL As String
        Get
            Return mstrSQL
        End Get
        Set(value As String)
            mstrSQL = value
        End Set
    End Property

    Private Sub pvwICustomMethods_ExecMethod(Name As Object) Implements PLLIB.ICustomMethods.ExecMethod

        GenericCustomMethod(CStr(Name), Me)

    End Sub


    Private Sub pvwIDeletable_Delete() Implements PLLIB.IDeletable.Delete

        GenericMethodIDeletable(Me)

    End Sub


    Private Function pvwIAddChildren_UserAdd() As Object Implements PLLIB.IAddChildren.UserAdd

        ' Adds use the direct child's type and name, not the remaining levels.
        Return GenericAddChildren_UserAdd(Me, mstrChildTypeKey, mstrChildName)


    End Function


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
            Level = 0
        Else
            Level = moParent.Level + 1
        End If

        ' The earlier recordset is closed before it is replaced, so repeated refreshes don't leave
        ' it open.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = GData.GetUpdateableRecordset(mstrSQL, "")

        ' The filter applies only with both a parent and a link field. Under a PLRoleChild it uses
        ' the ID of the node above the role node instead of the role node's own.
        If Not moParent Is Nothing And ParentLinkField > "" Then
            If TypeOf moParent Is PLRoleChild Then
                rstData.Filter = " " & ParentLinkField & " = " & moParent.Parent.ID
            Else
                rstData.Filter = " " & ParentLinkField & " = " & moParent.ID
            End If
        End If
        ' The three Rq types sort by id descending; every other type, the listed OCD and FCD keys
        ' included, sorts by name.
        Select Case mstrTypeKey
            Case "OCD_R", "OCD_P", "OCD"
                rstData.Sort = "name"

            Case "FCD_R", "FCD_P", "FCD"
                rstData.Sort = "name"

            Case "RqPending", "RqProcessing", "RqComplete"
                rstData.Sort = "id DESC"

            Case Else
                rstData.Sort = "name"

        End Select

    End Sub


    Private Function pvwIBrowsable_SSeek(ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek

        ' Clearing the filter lets Find search all rows, not only the parent's, and the recordset
        ' stays unfiltered until the next Refresh.
        rstData.Filter = ADODB.FilterGroupEnum.adFilterNone
        ' An empty recordset returns False without searching.
        If rstData.EOF And rstData.BOF Then
            Exit Function
        Else
            rstData.MoveFirst()
        End If
        ' Find starts from the first row; with no match the cursor ends at EOF, which gives False.
        rstData.Find(" ID = " & ID)
        pvwIBrowsable_SSeek = Not rstData.EOF

    End Function

    Private Function pvwIDeleteOwnMessage_DeleteMsg() As MsgBoxResult Implements PLLIB.IDeleteOwnMessage.DeleteMsg
        Dim msg As String

        msg = mstrDeleteMessage

        ' The user's Yes or No choice goes back to the caller, which decides whether to delete.
        pvwIDeleteOwnMessage_DeleteMsg = MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confim Delete")

    End Function

    Private Sub pvwIEditable_Update(Fields As Collection) Implements PLLIB.IEditable.Update
        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)

    End Sub
End Class
