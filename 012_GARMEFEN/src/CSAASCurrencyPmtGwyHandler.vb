' Records, per currency master id, the DLL name and class name of a payment gateway handler,
' stored in saas_currency_pmtgwyhandler via the CDataEntity base. All three values are plain
' properties with no lookup in their setters, unlike the id setters in CSAASCustomer. It takes no
' children and keeps no master relation.
Imports FENVELIN
<ALAuditableDataEntityAttribute()> Public Class CSAASCurrencyPmtGwyHandler : Inherits CDataEntity


    Private mlngCurrencyMasterID As Long
    Private mstrDLLName As String
    Private mstrClassName As String

    ''' <summary>
    ''' Backed by mlngCurrencyMasterID. The fk_currencymaster_id mapping refers to the property
    ''' name, not the field name.
    ''' </summary>
    Property FKCurrencyMasterID As Long
        Get
            Return mlngCurrencyMasterID
        End Get
        Set(value As Long)
            mlngCurrencyMasterID = value
        End Set
    End Property


    Property DLLName As String
        Get
            Return mstrDLLName
        End Get
        Set(value As String)
            mstrDLLName = value
        End Set
    End Property

    Property PmtGwyClassName As String
        Get
            Return mstrClassName
        End Get
        Set(value As String)
            mstrClassName = value
        End Set
    End Property


    Overrides Sub AddChild(obj As Object)
        ' Do nothing
    End Sub

    Overrides Function GetNewInstance() As Object
        Return New CSAASCurrencyPmtGwyHandler
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        ' Do nothing
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("fk_currencymaster_id", "FKCurrencyMasterID", CData.SQLFormatEnum.Num)
        MyBase.AddFieldPropertyMap("dllname", "DLLName", CData.SQLFormatEnum.Str)
        ' The column is named classname but the property is PmtGwyClassName. The mapping string
        ' must match the property, so renaming the property means updating this line.
        MyBase.AddFieldPropertyMap("classname", "PmtGwyClassName", CData.SQLFormatEnum.Str)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        ' Do nothing
    End Sub

    Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        ' Do nothing
    End Function

    Public Sub New()
        MyBase.New("saas_currency_pmtgwyhandler", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub
End Class
