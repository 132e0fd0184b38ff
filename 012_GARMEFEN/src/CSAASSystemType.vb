Imports FENVELIN

''' <summary>
''' Lookup table of the accounting systems connections and reports are for, saas_systemtype.
''' </summary>
<ALAuditableDataEntity()> _
Public Class CSAASSystemType
    Inherits CDataEntity

    Private mstrName As String

    Public Property Name As String
        Get
            Return mstrName
        End Get
        Set(value As String)
            mstrName = value
        End Set
    End Property

#Region "CDataEntity methods"

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASSystemType(ConnectionString)
    End Function

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("saas_systemtype", "id", "ID", ConnectionString)
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.SQLFTString)
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object)
        Me.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Public Overrides Sub AddChild(obj As Object)
        ' not applicable
    End Sub
#End Region

End Class
