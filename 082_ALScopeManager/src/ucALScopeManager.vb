' Provides a control for choosing which tenants can see each folder and report. The left tree
' holds folders (groups of type GROUP) with their viewable reports beneath, and the right list
' holds an ALL entry plus one item per tenant. Every tag is a one-letter prefix followed by an id,
' and Mid(...,2) strips the prefix. Clicking a node loads that object's tenant rows and sets the
' checks to match, with ALL checked when no rows exist. Checking or unchecking an item writes
' through ALTenanAssignment. mblnByPassCheckEvent stops those writes while checks are being set by
' code.
Option Explicit On

Imports GARMEFEN

Public Class ucALScopeManager
   Inherits System.Windows.Forms.UserControl
   ''' <summary>
   ''' While True, ItemChecked ignores changes so that loading checks for a node writes nothing
   ''' back.
   ''' </summary>
   Private mblnByPassCheckEvent As Boolean
   ''' <summary>
   ''' Filled on the first read of Group and reused afterwards.
   ''' </summary>
   Private mcsaasGroup As GARMEFEN.CSAASGroup

#Region "Initialisation"
   Public Sub New()
      MyBase.New()

      'This call is required by the Windows Form designer.
      InitializeComponent()

      ' Any failure while building the tree or the list reports the error and then exits the
      ' application.
      Try
         Me.lblObject.Text = My.Resources.LBLOBJECT
         Me.lblScope.Text = My.Resources.LBLSCOPE
         LoadObjects()
         LoadTenants()
      Catch ex As Exception
         HandleError(ex)
         System.Windows.Forms.Application.Exit()
      End Try
   End Sub

   Private Sub LoadObjects()
      Dim roMR As New GARMEFEN.CSAASReport(gstrConn)
      Dim roRG As New GARMEFEN.CSAASGroup(gstrConn)
      Dim rio As New System.Windows.Forms.ImageList
      Dim ralRG As CSAASGroup

      rio.Images.Add("folder", My.Resources._32_accountants_pack_report)
      rio.Images.Add("report", My.Resources._32_report)
      tvwObjects.ImageList = rio
      For Each ralRG In roRG.GetListOf
         If ralRG.Type = "GROUP" Then
            ' The key "F"+id lets reports find their parent folder by key below, for example group
            ' 4 gets key F4.
            With tvwObjects.Nodes.Add("F" & ralRG.ID, ralRG.Name, "folder")
               .Tag = "F" & ralRG.ID
               .SelectedImageKey = "folder"
            End With
         End If
      Next
      Dim ralMR As CSAASReport
      For Each ralMR In roMR.GetListOf
         Try
            If Not ralMR.Hidden And ralMR.IsViewableReport Then
               ' If no folder has key "F" plus the report's group id, the indexer yields Nothing
               ' and Add throws, so the Catch drops that report.
               With tvwObjects.Nodes("F" & ralMR.Group.ID).Nodes.Add("R" & ralMR.ID, ralMR.Name, "report")
                  .Tag = "R" & ralMR.ID
                  .SelectedImageKey = "report"
               End With
            End If
         Catch ex As Exception
            'Do not add invisible items
         End Try
      Next

      Me.tvwObjects.Sort()
      Me.tvwObjects.ExpandAll()
   End Sub

   Private Sub LoadTenants()
      Dim alt As New GARMEFEN.ALTenant(gstrConn)
      Dim albc As ALTenant

      ' ALL is added first with key and tag "ALL" so handlers can fetch it by key.
      lstObjectScope.Items.Add("ALL", My.Resources.TENANT_LIST_HEADER, "").Tag = "ALL"


      For Each albc In alt.GetListOf
         ' Tenant 7 gets key and tag "T7", and Mid(tag,2) later yields "7".
         lstObjectScope.Items.Add("T" & albc.ID, albc.Name, "").Tag = "T" & albc.ID
      Next
   End Sub

#End Region

#Region "Public Function Section"

   ''' <summary>
   ''' Places FilePath as the data source of an OLE DB connection string.
   ''' </summary>
   Public Function GetSVDConnectionString(ByVal FilePath As String)
      GetSVDConnectionString = _
      "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & FilePath & ";" & _
      "Jet OLEDB:Database Password=<database-password>;"

   End Function


   Public ReadOnly Property Group() As GARMEFEN.CSAASGroup
      Get
         If mcsaasGroup Is Nothing Then
            Dim rodt As System.Data.DataTable
            Dim rod As New FENVELIN.CData(gstrConn)
            Dim rstrSQL As String

            ' Takes the first matching row, and with no row Rows(0) throws.
            rstrSQL = "select group_id from group_detail where member_id = " & 1 & " and member_type = " & CLng(1)
            rodt = rod.GetDataTable(rstrSQL)
            mcsaasGroup = New GARMEFEN.CSAASGroup(gstrConn)
            mcsaasGroup.GetByID(CType(rodt.Rows(0).Item("group_id"), Long))
         End If
         Return mcsaasGroup
      End Get
   End Property

#End Region


#Region "Handle Selction Events"


   Private Sub tvwObjects_NodeMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles tvwObjects.NodeMouseClick
      Try
         ' Selecting first makes SelectedObjectId and SelectedObjectTypeId refer to the clicked
         ' node when checks change later.
         tvwObjects.SelectedNode = e.Node
         HandleNodeClick(e.Node)
      Catch ex As Exception
         HandleError(ex)
      End Try
   End Sub

   Private Sub HandleNodeClick(ByRef tnX As System.Windows.Forms.TreeNode)
      Dim rlngObjectId As Long
      Dim ralt As New ALTenanAssignment(gstrConn)
      Dim rALAryTenants As ArrayList
      Dim rblnAllTenants As Boolean
      Dim ralistviXTenant As ListViewItem

      ' A tag of "R12" yields object id 12.
      rlngObjectId = CLng(Mid(CStr(tnX.Tag), 2))
      rALAryTenants = ralt.GetTenantsForObject(rlngObjectId, Me.NodeTypeId(tnX))
      rblnAllTenants = False
      mblnByPassCheckEvent = True
      For Each ralistviXTenant In lstObjectScope.Items
         ralistviXTenant.Checked = False
         If ralistviXTenant.Tag <> "ALL" Then
            ' Compares the tenant id text with each row's column 0 through IsIn's late-bound
            ' equality.
            If IsIn(rALAryTenants, Mid(CStr(ralistviXTenant.Tag), 2)) Then
               ralistviXTenant.Checked = True
               rblnAllTenants = True ' if the item is explicitly named then thats not all
            Else
               ralistviXTenant.Checked = False
            End If
         End If
      Next

      ' The flag is True when some named tenant is assigned, so ALL is checked only when the
      ' object has no tenant rows.
      If rblnAllTenants = False Then
         lstObjectScope.Items.Item("ALL").Checked = True
      Else
         lstObjectScope.Items.Item("ALL").Checked = False
      End If

      mblnByPassCheckEvent = False

   End Sub

   Private Function IsIn(ByRef DataArray As ArrayList, ByVal Value As Object) As Boolean
      Dim raNA As Object
      Dim rblnIsIn As Boolean = False

      If Not IsNothing(DataArray) Then
         For Each raNA In DataArray
            ' Late-bound comparison lets a numeric tenant id in the row match a string such as
            ' "7".
            If raNA(0) = Value Then
               rblnIsIn = True
               Exit For
            End If
         Next
      End If

      IsIn = rblnIsIn

   End Function

   Private Sub lstObjectScope_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lstObjectScope.ItemChecked
      Dim ralistviXTenant As ListViewItem
      Dim rlngTenant As Long
      Dim ralistviX As ListViewItem

      Try
         If Not mblnByPassCheckEvent Then
            Dim ralt As New ALTenanAssignment(gstrConn)
            ralistviX = e.Item
            ' Tenant 0 stands for ALL in the branches below.
            If ralistviX.Tag = "ALL" Then
               rlngTenant = 0
            Else
               rlngTenant = CLng(Mid(CStr(ralistviX.Tag), 2))
            End If
            If ralistviX.Checked Then
               ' Database writes happen only once gblnLoaded is set, although the list checks are
               ' still adjusted.
               If gblnLoaded Then
                  If rlngTenant = 0 Then
                     ' Checking ALL deletes every row for the object, which is the no-rows state
                     ' the click handler reads as ALL.
                     ralt.GlobaliseObjectTenancy(CLng(SelectedObjectId), Me.SelectedObjectTypeId)
                  Else
                     ralt.AssignObjectToTenant(rlngTenant, CLng(SelectedObjectId), Me.SelectedObjectTypeId)
                  End If
               End If
               ' Detaching the handler stops the check changes below from re-entering this method,
               ' and it is attached again after them.
               RemoveHandler lstObjectScope.ItemChecked, AddressOf lstObjectScope_ItemChecked
               If rlngTenant = 0 Then
                  'Uncheck all
                  For Each ralistviXTenant In lstObjectScope.Items
                     If ralistviXTenant.Tag <> "ALL" Then
                        ralistviXTenant.Checked = False
                     Else
                        ralistviXTenant.Checked = True
                     End If
                  Next
               Else
                  ' Checking a named tenant clears ALL, since the object now has an explicit row.
                  lstObjectScope.Items.Item("ALL").Checked = False
               End If
               AddHandler lstObjectScope.ItemChecked, AddressOf lstObjectScope_ItemChecked
            Else
               If gblnLoaded Then
                  ' The unchecked item is already counted as unchecked, so zero means nothing
                  ' would remain selected, and the delete is skipped in favour of HandleUserError.
                  If CountCheckedItems(lstObjectScope) = 0 Then
                     Throw New exNoneAssigned
                  End If
                  ralt.UnassignObjectFromTenant(rlngTenant, CLng(SelectedObjectId), CType(SelectedObjectTypeId, ALTenanAssignment.eMetaDataObjectType))
               End If
            End If
         End If
      Catch excp As exNoneAssigned
         HandleUserError(excp)
      Catch ex As Exception
         HandleError(ex)
      End Try
   End Sub

#End Region

#Region "Public Properties"

   Public ReadOnly Property SelectedObjectId() As Object
      Get
         ' Returns the id text without its prefix, and callers convert it with CLng.
         SelectedObjectId = Mid(CStr(tvwObjects.SelectedNode.Tag), 2)
      End Get
   End Property

   Public ReadOnly Property SelectedObjectTypeId() As Object
      Get
         SelectedObjectTypeId = Me.NodeTypeId(tvwObjects.SelectedNode)
      End Get
   End Property

   ''' <summary>
   ''' Prefix R maps to Report, F to Folder and C to Container, while any other prefix returns
   ''' Nothing.
   ''' </summary>
   Default Public ReadOnly Property NodeTypeId(ByVal NodeX As System.Windows.Forms.TreeNode) As Object
      Get
         If NodeX.Tag.ToString.Substring(0, 1) = "R" Then
            NodeTypeId = ALTenanAssignment.eMetaDataObjectType.Report
         ElseIf NodeX.Tag.ToString.Substring(0, 1) = "F" Then
            NodeTypeId = ALTenanAssignment.eMetaDataObjectType.Folder
         ElseIf NodeX.Tag.ToString.Substring(0, 1) = "C" Then
            NodeTypeId = ALTenanAssignment.eMetaDataObjectType.Container
         End If

      End Get
   End Property

#End Region

   Private Sub ucALScopeManager_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

   End Sub

   Private Sub ucALScopeManager_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move

   End Sub


   Public Sub SelectFirstObjecT()
      ' Needs at least one node in the tree, otherwise Item(0) throws.
      tvwObjects.SelectedNode = tvwObjects.Nodes.Item(0)
      mblnByPassCheckEvent = True
      With tvwObjects.Nodes
         HandleNodeClick(.Item(0))
      End With
      mblnByPassCheckEvent = False
   End Sub

   ''' <summary>
   ''' Counts every checked item, ALL included.
   ''' </summary>
   Private Function CountCheckedItems(ByVal lstObjectScope As ListView) As Long
      Dim ralistviX As ListViewItem
      For Each ralistviX In lstObjectScope.Items
         If ralistviX.Checked Then
            CountCheckedItems += 1
         End If
      Next
   End Function
End Class
