' Persists a named purchase method in saas_purchasemethod, mapping only the name column and
' declaring no children, foreign objects or foreign key of its own.
Option Explicit On
Option Strict On
Imports FENVELIN
<ALAuditableDataEntity()> Public Class CSAASPurchaseMethod
    Inherits CDataEntity


#Region "Private Members"
    Private mstrName As String
#End Region


    ''' <summary>
    ''' Only Online is declared, with the fixed value 1.
    ''' </summary>
    Public Enum PurchaseMethodEnum
        Online = 1
    End Enum

    Public Sub New()
        ' Always uses the default CSAASDB connection string, because this constructor takes no
        ' connection string to pass on.
        MyBase.New("saas_purchasemethod", "id", "ID", New CSAASDB().ConnectionString, True)
    End Sub
    Public Property Name As String
        Get
            Name = mstrName
        End Get
        Set(name As String)
            mstrName = name
        End Set
    End Property

    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New CSAASPurchaseMethod()
    End Function

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eString)
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()

    End Sub

    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    Public Overrides Sub AddChild(obj As Object)

    End Sub

   
End Class
