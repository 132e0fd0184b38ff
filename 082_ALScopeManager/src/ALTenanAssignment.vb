' Reads and writes rows of the tenant_access table, each linking one object, identified by an id
' plus a type code from eMetaDataObjectType, to one tenant. Lookups and deletes build SQL from the
' given numbers and run it through a CData created from the inherited connection string. Inserts
' instead create a fresh inherited-type record and call Save. Assigning first checks the existing
' rows so that an object never gains a second row for the same tenant.
Option Explicit On

Imports FENVELIN

Friend Class ALTenanAssignment
   Inherits GARMEFEN.ALTenantAccess
   ''' <summary>
   ''' These numeric values are written into object_type_id, so changing one changes which stored
   ''' rows match.
   ''' </summary>
   Public Enum eMetaDataObjectType
      ConnectionType = 1
      Connection = 2
      Container = 3
      Expression = 4
      Folder = 5
      Report = 6
      ReportEntity = 7
      Root = 8
      AdminRoot = 9
      AdminConnection = 10
      AdminContainer = 11
      AdminConnType = 12
   End Enum
   Sub New(Optional ByVal ConnectionString As String = "")
      MyBase.New(ConnectionString)
   End Sub

   Public Function GetTenantsForObject(ByVal ObjectID As Long, ByVal ObjectType As eMetaDataObjectType) As ArrayList
      Dim rod As New CData(ConnectionString)

      ' Each item is a row, and callers read the tenant id from index 0.
      GetTenantsForObject = rod.GetDataArrayList("SELECT tenant_id FROM tenant_access WHERE object_id = " & ObjectID & " AND object_type_id = " & ObjectType)

   End Function

   Public Function CountTenantsForObject() As Long
      Dim rod As New CData(ConnectionString)

      ' Filters on this instance's inherited ObjectId and ObjectTypeId rather than on parameters,
      ' so those must be set before calling.
      CountTenantsForObject = CLng(rod.ExecuteScalar("SELECT COUNT(*) FROM tenant_access WHERE object_id = " & ObjectId & " AND object_type_id = " & ObjectTypeId))

   End Function

   Public Sub AssignObjectToTenant(ByVal TenantId As Long, ByVal ObjectId As Long, ByVal ObjectTypeId As eMetaDataObjectType)
      Dim ratnaac As GARMEFEN.ALTenantAccess
      Dim rblnAssigned As Boolean = False

      ' Only this tenant's row for the given object counts.
      For Each raRow As Object In GetTenantsForObject(ObjectId, ObjectTypeId)
         If CLng(raRow(0)) = TenantId Then rblnAssigned = True
      Next
      If Not rblnAssigned Then
         ' A new record from the base class carries the connection, so Save writes the new row to
         ' the same database.
         ratnaac = GetNewInstance
         ratnaac.TenantId = TenantId
         ratnaac.ObjectId = ObjectId
         ratnaac.ObjectTypeId = ObjectTypeId
         ratnaac.Save()
      End If

   End Sub

   Public Sub GlobaliseObjectTenancy(ByVal ObjectId As Long, ByVal ObjectTypeId As eMetaDataObjectType)
      Dim rod As New CData(ConnectionString)
      ' Removes every tenant row for the object whatever the tenant.
      rod.ExecTransaction("DELETE FROM tenant_access WHERE object_id = " & ObjectId & " AND object_type_id = " & ObjectTypeId)
   End Sub

   Public Sub UnassignObjectFromTenant(ByVal TenantId As Long, ByVal ObjectId As Long, ByVal ObjectTypeId As eMetaDataObjectType)
      Dim rod As New CData(ConnectionString)
      ' Removes only the one tenant's row, leaving other tenants' rows for the object in place.
      rod.ExecTransaction("DELETE FROM tenant_access WHERE object_id = " & ObjectId & " AND object_type_id = " & ObjectTypeId & " AND tenant_id = " & TenantId)
   End Sub

End Class
