' Supplies the second level of the Request Manager tree: three fixed in-memory rows (Processing,
' Complete, Pending). Each row yields a PLGenericChild built from that row's child_type_key as its
' child node. Refresh builds the rows and must run before navigation; Children then picks the
' child by the current row's ID and sets itself as that child's parent. Each row carries an
' autorefresh interval in seconds, which the edit form changes through EditFields and Update. That
' value lives only in the in-memory recordset, and Refresh resets it to 0.
Option Strict Off
Option Explicit On


Imports PLLib

Public Class PLMonitorGroups
    Implements IBrowsable, IEditable, IDisplay, ICustomMethods, IDescribeMyChildren, ISignalUI

    ''' <summary>
    ''' Three-row recordset built by Refresh; its current row decides ID, TypeKEY, Description and
    ''' which child Children returns.
    ''' </summary>
    Private rstData As ADOR.Recordset
    Private moParent As IBrowsable
    ''' <summary>
    ''' Child last handed out by Children; it stays Nothing until the first call, and that first
    ''' call is what creates the three children.
    ''' </summary>
    Private moChildren As IBrowsable
    Private mlngExplorerLevel As Integer
    Private mlngSeekPointer As Integer

    Private Sub Class_Terminate_Renamed()
        On Error Resume Next
        If Not rstData Is Nothing Then
            If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If
        rstData = Nothing
    End Sub

#Region " Browsable Interface Implementation "

    Private ReadOnly Property IBrowsable_BOF() As Boolean Implements IBrowsable.BOF
        Get
            IBrowsable_BOF = rstData.BOF
        End Get
    End Property


    ''' <summary>
    ''' The statics belong to this instance and are built once, on the first call while moChildren
    ''' is Nothing; later calls reuse the same three objects. With the cursor on row 3, for example,
    ''' this returns the RqPending child after setting its Parent to Me.
    ''' </summary>
    Private ReadOnly Property IBrowsable_Children() As IBrowsable Implements IBrowsable.Children
        Get
            Static osp As PLGenericChild
            Static oRQCOMPLETE As PLGenericChild
            Static oRQPENDING As PLGenericChild

            If moChildren Is Nothing Then
                osp = New PLGenericChild
                ' The first three arguments repeat the child_type_key of the matching row in
                ' Refresh.
                osp.GenericInstantiate("RqProcessing", "RqProcessing", "RqProcessing", "", "", "status")

                oRQCOMPLETE = New PLGenericChild
                oRQCOMPLETE.GenericInstantiate("RqComplete", "RqComplete", "RqComplete", "", "", "status")

                oRQPENDING = New PLGenericChild
                oRQPENDING.GenericInstantiate("RqPending", "RqPending", "RqPending", "", "", "status")

            End If

            Select Case Me.RawData.Fields("ID").Value

                Case 1
                    moChildren = osp
                Case 2
                    moChildren = oRQCOMPLETE
                Case 3
                    moChildren = oRQPENDING

            End Select

            moChildren.Parent = Me

            IBrowsable_Children = moChildren
        End Get
    End Property

    ''' <summary>
    ''' Acts only when the current row has a non-empty child_type_key and passes that key as both
    ''' type arguments; otherwise it returns Nothing.
    ''' </summary>
    Private Function IAddChildren_UserAdd() As Object
        If Me.RawData.Fields("child_type_key").Value > "" Then

            IAddChildren_UserAdd = GenericAddChildren_UserAdd(Me, Me.RawData.Fields("child_type_key").Value, Me.RawData.Fields("child_type_key").Value)
        End If
    End Function

    Private ReadOnly Property IBrowsable_Item(ByVal Name As String) As Object Implements IBrowsable.Item
        Get
        End Get
    End Property


    Private ReadOnly Property IBrowsable_EOF() As Boolean Implements IBrowsable.EOF
        Get
            IBrowsable_EOF = rstData.EOF
        End Get
    End Property


    Private ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property


    Private Property Level() As Integer Implements IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property


    Private ReadOnly Property IBrowsable_Name() As String Implements IBrowsable.Name
        Get
            IBrowsable_Name = rstData.Fields("Name").Value
        End Get
    End Property


    Private ReadOnly Property IBrowsable_NoData() As Boolean Implements IBrowsable.NoData
        Get
            IBrowsable_NoData = rstData.EOF And rstData.BOF
        End Get
    End Property


    Private Property IBrowsable_Parent() As IBrowsable Implements IBrowsable.Parent
        Get
            IBrowsable_Parent = moParent
        End Get
        Set(ByVal Value As IBrowsable)
            moParent = Value
        End Set
    End Property


    Private ReadOnly Property RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    ''' <summary>
    ''' Varies by row so that each group gets its own icon through SmallIcon; row 2, for example,
    ''' gives "PLMonitorGroup2".
    ''' </summary>
    Private ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            TypeKEY = "PLMonitorGroup" & ID
        End Get
    End Property

    Private ReadOnly Property IBrowsable_TypeName() As String Implements IBrowsable.TypeName
        Get
            IBrowsable_TypeName = "Monitoring"
        End Get
    End Property


    Private Sub IBrowsable_MoveFirst() Implements IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub

    Private Sub IBrowsable_MovePrevious() Implements IBrowsable.MovePrevious
    End Sub

    Private Sub IBrowsable_MoveLast() Implements IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub


    Private Sub IBrowsable_MoveNext() Implements IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub


    ''' <summary>
    ''' Rebuilds the three rows on each call and discards any autorefresh values set through Update.
    ''' Level becomes 0 without a parent, otherwise one more than the parent's level.
    ''' </summary>
    Private Sub IBrowsable_Refresh() Implements IBrowsable.Refresh
        If Not moParent Is Nothing Then
            Me.Level = moParent.Level + 1
        Else
            Me.Level = 0
        End If

        If Not rstData Is Nothing Then
            If rstData.State = ADOR.ObjectStateEnum.adStateOpen Then rstData.Close()
        End If

        rstData = New ADOR.Recordset

        With rstData
            .Fields.Append("id", ADOR.DataTypeEnum.adInteger)
            .Fields.Append("name", ADOR.DataTypeEnum.adVarChar, 100)
            .Fields.Append("autorefresh", ADOR.DataTypeEnum.adInteger)
            .Fields.Append("child_type_key", ADOR.DataTypeEnum.adVarChar, 100)

            .Open()

            ' AddNew pairs field names with values by position, so the order here need not follow
            ' the append order; autorefresh starts at 0, the Off choice in EditFields.
            .AddNew(New Object() {"id", "name", "child_type_key", "autorefresh"}, New Object() {1, "Processing", "RqProcessing", 0})
            .AddNew(New Object() {"id", "name", "child_type_key", "autorefresh"}, New Object() {2, "Complete", "RqComplete", 0})
            .AddNew(New Object() {"id", "name", "child_type_key", "autorefresh"}, New Object() {3, "Pending", "RqPending", 0})

            .UpdateBatch()
            .MoveFirst()
        End With
    End Sub


    ''' <summary>
    ''' Find scans forward from the first row; IDs 1 to 3 succeed, while any other ID leaves the
    ''' cursor at EOF and returns False. A prior Refresh is required.
    ''' </summary>
    Private Function IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements IBrowsable.SSeek
        rstData.Filter = ADOR.FilterGroupEnum.adFilterNone
        rstData.MoveFirst()

        rstData.Find(" ID = " & ID)
        IBrowsable_SSeek = Not rstData.EOF
    End Function


    ''' <summary>
    ''' Only "WHAT" is accepted, and it does nothing; any other name raises.
    ''' </summary>
    Private Sub ExecMethod(ByVal Name) Implements ICustomMethods.ExecMethod

        Select Case Name

            Case "WHAT"

            Case Else
                Err.Raise(&H80004000, "PLSuper.ExecMethod", "Unsupported Custom Method " & Name & ".")

        End Select
    End Sub


    Private ReadOnly Property ICustomMethods_MethodCallList() As Object Implements ICustomMethods.MethodCallList
        Get
            ICustomMethods_MethodCallList = Nothing
        End Get
    End Property


    Private ReadOnly Property ICustomMethods_MethodDescList() As Object Implements ICustomMethods.MethodDescList
        Get
            ICustomMethods_MethodDescList = Nothing
        End Get
    End Property


    Private ReadOnly Property ICustomMethods_Item(ByVal Key As String) As stdole.StdPicture Implements ICustomMethods.Item
        Get
            ICustomMethods_Item = CType(AxHostConverter.ImageToPictureDisp(TryGetIcon(Key)?.ToBitmap()), stdole.StdPicture)
        End Get
    End Property


    Private ReadOnly Property ICustomMethods_UsesToolbar() As Boolean Implements ICustomMethods.UsesToolbar
        Get
            ICustomMethods_UsesToolbar = False
        End Get
    End Property


    Private ReadOnly Property IDisplay_LargeIcon() As stdole.StdPicture Implements IDisplay.LargeIcon
        Get
        End Get
    End Property


    Private ReadOnly Property IDisplay_Preview() As stdole.StdPicture Implements IDisplay.Preview
        Get
        End Get
    End Property


    Private ReadOnly Property IDisplay_SmallIcon() As System.Drawing.Icon Implements IDisplay.SmallIcon
        Get
            IDisplay_SmallIcon = TryGetIcon(Me.TypeKEY)
        End Get
    End Property


    ''' <summary>
    ''' Writes only the autorefresh value to the current row; a name entry in Fields is not applied.
    ''' Update commits to the in-memory recordset alone, so the value lasts only until the next
    ''' Refresh.
    ''' </summary>
    Private Sub IEditable_Update(ByVal Fields As Microsoft.VisualBasic.Collection) Implements IEditable.Update
        With rstData
            .Fields("autorefresh").Value = Fields("autorefresh").Value

            .Update()

        End With
    End Sub

#Region "ISignalUI"

    ''' <summary>
    ''' Reads and writes the same global as PLMonitor, so either class sees a UI set through the
    ''' other.
    ''' </summary>
    Private Property ISignalUI_UI() As Object Implements ISignalUI.UI
        Get
            ISignalUI_UI = gobjUIConsole
        End Get
        Set(ByVal Value As Object)
            gobjUIConsole = Value
        End Set
    End Property

#End Region

#Region " IDescribeMyChildren "

    ''' <summary>
    ''' Text depends on the current row's ID; IDs outside 1 to 3 return Nothing, and the setter
    ''' discards its value.
    ''' </summary>
    Private Property IDescribeMyChildren_Description() As String Implements IDescribeMyChildren.Description
        Get
            Select Case ID
                Case 1
                    IDescribeMyChildren_Description = "Processing Request"
                Case 2
                    IDescribeMyChildren_Description = "Completed Request"
                Case 3
                    IDescribeMyChildren_Description = "Pending Request"
            End Select
        End Get
        Set(ByVal Value As String) : End Set
    End Property
#End Region


#Region "IEditable"

    Private ReadOnly Property IEditFields() As Collection Implements IEditable.EditFields
        Get
            IEditFields = New Collection
            With IEditFields

                .Add(FieldFactory("name", "Name", 200, 100, enumEditMethod.enumTextEntry, False, Nothing, Nothing, ""))
                ' Dropdown values are seconds between refreshes, with 0 meaning Off; picking "On -
                ' 30 Seconds", for example, stores 30. The field is added under the key
                ' "autorefresh", the same key Update looks up.
                .Add(FieldFactory("autorefresh", "Auto Refresh Requests while Selected", 3, 0, enumEditMethod.enumDropdownList, False, New Object() {0, 2, 5, 10, 30, 60}, New Object() {"Off", "On - 2 Seconds", "On - 5 Seconds", "On - 10 Seconds", "On - 30 Seconds", "On - 60 Seconds"}, ""), "autorefresh")

            End With
        End Get
    End Property

#End Region

#End Region

End Class
