' A user control that browses entities in a tree view and runs their custom methods from a context
' menu. Root nodes come from a class ID or from ALInheritableBase objects, and double-clicking a
' node reloads its children through ShowAIEntityTreeNode. Selecting a node raises NodeSelect and
' then rebuilds the context menu from that entity's method list. A menu item runs its method
' either directly or on a ucThreadManage control, which is shown in a supplied container or in a
' form of its own. Every entity lookup receives ConnectionString, so set it before nodes are added
' or selected.
Imports System.Windows.Forms
Imports ALLIB
Imports ALDBMethods
Imports System.ComponentModel
Public Class ucExplorer
    'Definicion del evento
    Public Event NodeSelect(ByRef SelectedNode As System.Windows.Forms.TreeNode)
    Private mstrImagesFolder As String
    Private mstrRootClsID As String
    Private mstrConnectionString As String
    ''' <summary>
    ''' WithEvents binds ErrorOccurred. It is reassigned on every asynchronous call, so only the
    ''' most recently launched thread control has its events handled.
    ''' </summary>
    Private WithEvents mucThread As ucThreadManage
    Private mblnExecMethodsAsynchronously As Boolean
    ''' <summary>
    ''' Typed as Object and used late-bound for Controls and visible in CustomMethod_Click, so
    ''' whatever is assigned must expose both members.
    ''' </summary>
    Private mobjThreadManageControlContainer As Object
    Private mblnShowStatusBar As Boolean
    Public Property ThreadManageControlContainer() As Object
        Get
            ThreadManageControlContainer = mobjThreadManageControlContainer
        End Get
        Set(ByVal Value As Object)
            mobjThreadManageControlContainer = Value
        End Set
    End Property
    Public Property ExecMethodsAsynchronously() As Boolean
        Get
            ExecMethodsAsynchronously = mblnExecMethodsAsynchronously
        End Get
        Set(ByVal Value As Boolean)
            mblnExecMethodsAsynchronously = Value
        End Set
    End Property
    Public Property ConnectionString() As String
        Get
            ConnectionString = mstrConnectionString
        End Get
        Set(ByVal Value As String)
            mstrConnectionString = Value
        End Set
    End Property
    ''' <summary>
    ''' Sets the caption and lets ShowAIEntityTreeNode build the top-level node, passing False and
    ''' no parent node.
    ''' </summary>
    Public Sub AddRootNode(ByVal ClassID As String)
        Me.Text = "MMC - [" & ClassID & "]"
        ShowAIEntityTreeNode(Me.tvwExplore, New CTreeObjIdentifier(ClassID), False, Nothing, ConnectionString)
    End Sub

    Public Sub AddRootNode(ByRef NodeObject As ALLIB.ALInheritableBase)
        ' The node identity string is ClsID, a dot, then UniqueIdentifier. For example, class "C1"
        ' with identifier "7" gives "C1.7".
        AddTreeNode(Me.tvwExplore.Nodes, NodeObject.ClsID & "." & NodeObject.UniqueIdentifier, NodeObject.Name, NodeObject.ClsID & "." & NodeObject.UniqueIdentifier, "Key : " & NodeObject.UniqueIdentifier & " : Type : " & NodeObject.TypeName, NodeObject.TypeKEY)
    End Sub
    Public Sub AddRootNode(ByRef NodeObjects As Collection)
        Dim NodeObject As ALLIB.ALInheritableBase
        ' The loop variable is typed, so any collection item that is not an ALInheritableBase
        ' throws an InvalidCastException here.
        For Each NodeObject In NodeObjects
            AddTreeNode(Me.tvwExplore.Nodes, NodeObject.ClsID & "." & NodeObject.UniqueIdentifier, NodeObject.Name, NodeObject.ClsID & "." & NodeObject.UniqueIdentifier, "Key : " & NodeObject.UniqueIdentifier & " : Type : " & NodeObject.TypeName, NodeObject.TypeKEY)
        Next
    End Sub
    ''' <summary>
    ''' The getter always returns True, and the setter discards the value it is given.
    ''' </summary>
    Public Property UseDotNetWrapper() As Boolean
        Get
            UseDotNetWrapper = True
        End Get
        Set(ByVal Value As Boolean)
            'OPT: Si se está usando el objeto de GUI para construirse 
            'la capacidad, ignorar.
        End Set
    End Property

    'OPT: Al Framework 7: EXP_1_1
    Public Property ShowStatusBar() As Boolean
        Get
            ShowStatusBar = mblnShowStatusBar
        End Get
        Set(ByVal Value As Boolean)
            mblnShowStatusBar = Value
            ' Also shows or hides the status strip. The constructor sets this to False, so the bar
            ' starts hidden.
            stExplorer.Visible = mblnShowStatusBar
        End Set
    End Property

    Private Sub ucExplore_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.LoadTree()
    End Sub

    Private Sub LoadTree()
    End Sub
    Public Sub New()
        MyBase.New()
        Call InitializeComponent()
        ' Empty rather than Nothing, so string concatenation and comparisons on the connection
        ' string do not meet a null.
        mstrConnectionString = ""
        'OPT: Al Framework 7: EXP_1_1
        ShowStatusBar = False
        Try
            ' This menu's items are cleared and rebuilt on every AfterSelect.
            Me.ContextMenuStrip = mnuCustomMethods
            mstrImagesFolder = General.WrapPath(My.Application.Info.DirectoryPath & "\Graphics")
            If System.IO.Directory.Exists(mstrImagesFolder) Then
                ' Each top-level .ico file beside the executable is registered under its file name
                ' without the extension. For example, "Export.ico" becomes key "Export", which
                ' matches a method name in AfterSelect's image lookup.
                For Each strIconFile As String In My.Computer.FileSystem.GetFiles(mstrImagesFolder, FileIO.SearchOption.SearchTopLevelOnly, "*.ico")
                    imgList.Images.Add(General.StripFileFromPath(strIconFile).Replace(".ico", ""), New System.Drawing.Bitmap(strIconFile.ToString))
                Next
            End If
        Catch ex As Exception
            ' Any failure while loading images is reported here, so the control is still
            ' constructed, possibly with only some icons.
            ProcessUnhandledException(ex)
        End Try
    End Sub
    Private Sub tvwExplore_NodeMouseDoubleClick1(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwExplore.NodeMouseDoubleClick
        Try
            ' The time taken for the reload and the expand or collapse is shown in milliseconds in
            ' the status label.
            Dim dtiniTime As Date = Now
            Dim dtFinTime As Date
            ' The children are always reloaded first. An expanded node is then reloaded again and
            ' collapsed, and a collapsed one is expanded.
            Call ShowAIEntityTreeNode(Me.tvwExplore, New CTreeObjIdentifier(tvwExplore.SelectedNode.Tag), True, Me.tvwExplore.SelectedNode, ConnectionString)
            If Me.tvwExplore.SelectedNode.IsExpanded Then
                Call ShowAIEntityTreeNode(Me.tvwExplore, New CTreeObjIdentifier(tvwExplore.SelectedNode.Tag), True, Me.tvwExplore.SelectedNode, ConnectionString)
                Me.tvwExplore.SelectedNode.Collapse()
            Else
                Me.tvwExplore.SelectedNode.Expand()
            End If
            dtFinTime = Now
            ToolStripStatusLabel1.Text = CLng(dtFinTime.Subtract(dtiniTime).TotalMilliseconds).ToString
        Catch ex As Exception
            ProcessUnhandledException(ex)
        End Try
    End Sub

    Public Sub tvwExploreRefresh()
        ' This needs a selected node. With none, reading SelectedNode.Tag throws, and this method
        ' does not catch it.
        Call ShowAIEntityTreeNode(Me.tvwExplore, New CTreeObjIdentifier(tvwExplore.SelectedNode.Tag), True, Me.tvwExplore.SelectedNode, ConnectionString)
    End Sub
    Private Sub CustomMethod_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Try
            Dim objCustomMethods As ALLIB.IACustomMethods
            ' A fresh entity is fetched for the selected node, because the one built during
            ' AfterSelect has already been disposed.
            Dim objBaseLogic As ALLIB.IAEntity = GetAEntityObjectFromNode(Me.tvwExplore.SelectedNode, ConnectionString)
            objCustomMethods = CType(objBaseLogic, ALLIB.IACustomMethods)
            Dim objBaseObject As ALLIB.IAEntity
            objBaseObject = CType(objCustomMethods, ALLIB.IAEntity)
            If ExecMethodsAsynchronously = True Then
                ' sender is the menu item, and its Tag holds the method name taken from
                ' MethodCallList during AfterSelect.
                mucThread = LaunchOnThread(objCustomMethods, "ExecMethod", sender.Tag)
                If ThreadManageControlContainer IsNot Nothing Then
                    ThreadManageControlContainer.Controls.Add(mucThread)
                    mucThread.Dock = DockStyle.Fill
                    mucThread.Visible = True
                    ThreadManageControlContainer.visible = True
                Else
                    ' The host form is created on first use and again after it is closed.
                    ' Otherwise each launch adds another thread control to the same form.
                    If mfrmThreadHost Is Nothing OrElse mfrmThreadHost.IsDisposed Then
                        mfrmThreadHost = New Form
                    End If
                    mfrmThreadHost.Controls.Add(mucThread)
                    mucThread.Dock = DockStyle.Fill
                    mucThread.Visible = True
                    mfrmThreadHost.Show()
                End If
            Else
                ' The method runs synchronously on the UI thread, and any exception goes to the
                ' handler below.
                objCustomMethods.ExecMethod(sender.tag)
                objCustomMethods = Nothing
            End If
        Catch ex As Exception
            ProcessUnhandledException(ex)
        End Try
    End Sub
    ''' <summary>
    ''' A standalone form that holds thread controls when no ThreadManageControlContainer is
    ''' supplied.
    ''' </summary>
    Private mfrmThreadHost As Form
    Private ChangingSelectedNode As Boolean
    Private Sub tvwExplore_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwExplore.AfterSelect
        Try
            Dim objCMethods As ALLIB.IACustomMethods
            Dim objBaseObject As IAEntity = Nothing
            Me.SuspendLayout()
            RaiseEvent NodeSelect(e.Node)
            'OPT: Construimos el menú contextual en el propio control.
            'Necesito que estén precargados el objeto y el nombre de la clase (typekey, proper...).
            Dim MethodsList As System.Array
            Dim MethodsDescList As System.Array
            Dim lngCnt As Long
            Dim objItem As System.Windows.Forms.ToolStripItem
            Dim tnNode As TreeNode = e.Node
            Me.mnuCustomMethods.Items.Clear()
            If tnNode IsNot Nothing Then
                ' The entity is rebuilt from the node, and its Parent is set from the parent node
                ' so the entity can see its context.
                objBaseObject = GetAEntityObjectFromNode(tnNode, ConnectionString)
                If objBaseObject IsNot Nothing Then
                    If tnNode.Parent IsNot Nothing Then
                        objBaseObject.Parent = GetAEntityObjectFromNode(tnNode.Parent, ConnectionString)
                    End If
                    If TypeOf objBaseObject Is ALLIB.IACustomMethods Then
                        objCMethods = CType(objBaseObject, ALLIB.IACustomMethods)
                        If objCMethods.MethodCallList IsNot Nothing Then
                            MethodsList = objCMethods.MethodCallList
                            MethodsDescList = objCMethods.MethodDescList
                            If MethodsList IsNot Nothing Then
                                ' MethodCallList and MethodDescList are read as parallel arrays
                                ' over the same bounds. Text comes from the description and Tag
                                ' from the method name.
                                For lngCnt = MethodsList.GetLowerBound(0) To MethodsList.GetUpperBound(0)
                                    objItem = Me.mnuCustomMethods.Items.Add(MethodsDescList(lngCnt))
                                    objItem.Tag = MethodsList(lngCnt)
                                    Try
                                        ' A method with no matching icon makes the Images lookup
                                        ' return Nothing. The Clone call then throws, and the
                                        ' empty catch leaves the item without an image.
                                        objItem.Image = imgList.Images.Item(MethodsList(lngCnt)).Clone()
                                    Catch ex As Exception
                                    End Try
                                    AddHandler objItem.Click, AddressOf CustomMethod_Click
                                Next
                            End If
                        End If
                    End If
                End If
            End If
            ' Only ALEntity instances are disposed here, since the menu handlers fetch their own
            ' entity again.
            If objBaseObject IsNot Nothing AndAlso TypeOf objBaseObject Is ALEntity Then
                CType(objBaseObject, IDisposable).Dispose()
            End If
            Me.ResumeLayout()
        Catch ex As Exception
            ProcessUnhandledException(ex)
        End Try
    End Sub
    Public Sub SetError(ByRef TreeViewNode As TreeNode, ByVal Err As String)
        ' The node's caption is replaced by the error text.
        TreeViewNode.Text = Err
    End Sub
    Private Sub mucThread_ErrorOccurred(ByVal Err As String, ByRef NodeThread As System.Windows.Forms.TreeNode) Handles mucThread.ErrorOccurred
    End Sub
    'Modificado m.VI_3_1_002
    Public ReadOnly Property SelectedEntity() As ALLIB.IAEntity
        Get
            ' Every read builds a new entity from the selected node. This property keeps no
            ' reference to it, and disposing it is left to the caller.
            Dim objBaseObject As ALLIB.IAEntity = GetAEntityObjectFromNode(Me.tvwExplore.SelectedNode, ConnectionString)
            SelectedEntity = objBaseObject
        End Get
    End Property
End Class
