' Links a customer to an accessor in the saas_customer_accesor table, through the CDataEntity
' base. Both id setters check that the referenced row exists and throw otherwise. Only the
' accessor is cached for the Accessor property; the customer is looked up and then discarded.
' SetMasterRelationShip lets either a CSAASCustomer or a CSAASAccessor act as master, and the
' entity accepts no children.
Imports FENVELIN
<ALAuditableDataEntityAttribute()> Public Class CSAASCustomerAccessor : Inherits CDataEntity
    Private mlngFkCustomerId As Long
    Private mlngFkAccesorId As Long
    Private mobjAccessor As CSAASAccessor
    Private mlngBActive As Long
    Private mdtStamp As Date
    Sub New(Optional ByVal ConnectionString As String = "")
        MyBase.New("saas_customer_accesor", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
    End Sub

    Property FkCustomerId As Long
        Get
            Return mlngFkCustomerId
        End Get
        Set(ByVal value As Long)
            ' The check builds CSAASCustomer() with no argument, so it reads from the configured
            ' default database, not from this object's connection string. A missing customer
            ' throws and leaves the stored id unchanged.
            Dim objCustomer As New CSAASCustomer()
            If objCustomer.GetByID(value) Then
                mlngFkCustomerId = value
            Else
                Throw New Exception("Invalid CSAASCustomer ID: " & value)
            End If
        End Set
    End Property

    Property FkAccesorId As Long
        Get
            Return mlngFkAccesorId
        End Get
        Set(ByVal value As Long)
            Dim objAccessor As New CSAASAccessor
            If objAccessor.GetByID(value) Then
                mlngFkAccesorId = value
                mobjAccessor = objAccessor
            Else
                Throw New Exception("Invalid CSAASAccesor ID: " & value)
            End If
        End Set
    End Property

    ReadOnly Property Accessor As CSAASAccessor
        Get
            Return mobjAccessor
        End Get
    End Property

    ''' <summary>
    ''' Stored as a Long rather than a Boolean and mapped with Num, so callers read and write
    ''' numbers here.
    ''' </summary>
    Property BActive As Long
        Get
            Return mlngBActive
        End Get
        Set(ByVal value As Long)
            mlngBActive = value
        End Set
    End Property

    <ALRefreshDataEntityPropertyAfterInsertAttribute()> ReadOnly Property DateStamp As Date
        Get
            Return mdtStamp
        End Get
    End Property

    Protected Sub _setreadonlyprop_DateStamp(dateStamp As Date)
        mdtStamp = dateStamp
    End Sub

    Overrides Function GetNewInstance() As Object
        Return New CSAASCustomerAccessor(MyBase.ConnectionString)
    End Function

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("fk_customer_id", "FkCustomerId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("fk_accesor_id", "FkAccesorId", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("b_active", "BActive", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("dt_stamp", "DateStamp", CData.SQLFormatEnum.DateTime)
    End Sub

    ''' <summary>
    ''' Sets both the foreign key column and the property holding it, depending on the master's
    ''' type. With any other master, both keep their previous values.
    ''' </summary>
    Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
        If TypeOf masterRelation Is CSAASCustomer Then
            MyBase.ForeignKey = "fk_customer_id"
            MyBase.ForeignKeyProperty = "FkCustomerId"
        End If

        If TypeOf masterRelation Is CSAASAccessor Then
            MyBase.ForeignKey = "fk_accesor_id"
            MyBase.ForeignKeyProperty = "FkAccesorId"
        End If
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
        ' Do nothing
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Always throws, so no child objects can be attached. Passing Nothing throws a
    ''' NullReferenceException from ToString instead.
    ''' </summary>
    Overrides Sub AddChild(obj As Object)
        Throw New Exception("Can't add this type of object " & obj.ToString)
    End Sub
End Class
