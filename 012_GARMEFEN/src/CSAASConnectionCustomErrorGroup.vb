' Maps a row of saas_connection_info_customerrorgroup, which holds a custom description and the id
' of a connection_info row, onto properties that the FENVELIN CDataEntity base loads and saves. It
' always uses the default CSAASDB connection string and exposes no child or foreign objects.
Imports FENVELIN
Public Class CSAASConnectionCustomErrorGroup
    Inherits CDataEntity

    ''' <summary>
    ''' Holds the id of the linked connection_info row, mapped from fk_connection_info_id.
    ''' </summary>
    Private mlngFKConnectionInfoID As Long
    Private mstrCustomDescription As String

    Public Property FKConnectionInfoID() As Long
        Get
            Return mlngFKConnectionInfoID
        End Get
        Set(ByVal Value As Long)
            mlngFKConnectionInfoID = Value
        End Set
    End Property

    Public Property CustomDescription() As String
        Get
            Return mstrCustomDescription
        End Get
        Set(ByVal Value As String)
            mstrCustomDescription = Value
        End Set
    End Property

    Public Sub New()
        MyBase.New("saas_connection_info_customerrorgroup", "id", "ID", (New CSAASDB).ConnectionString, True)
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' Uses the default connection string, like the constructor.
        GetNewInstance = New CSAASConnectionCustomErrorGroup
    End Function

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("fk_connection_info_id", "FKConnectionInfoID", FENVELIN.CData.SQLFormatEnum.sqlNumeric)
        AddFieldPropertyMap("custom_description", "CustomDescription", FENVELIN.CData.SQLFormatEnum.sqlString)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
    End Function
End Class
