''' <summary>
''' Class Created to manage the saas_language table without annoying FenveLin complaints.
''' And because this way it is reusable...
''' </summary>
''' <remarks></remarks>
Public Class CLanguage
    Inherits FENVELIN.CDataEntity
    Private mstrName As String

    ''' <summary>
    ''' Exposed as Object but stored as a string, so any value set is converted with CStr, and
    ''' values CStr cannot convert raise an exception.
    ''' </summary>
    Public Property Name() As Object
        Get
            Return mstrName
        End Get
        Set(ByVal Value As Object)
            mstrName = CStr(Value)
        End Set
    End Property

    Public Sub New()
        ' The connection string comes from a new CSAASDB rather than from the caller, so every
        ' instance works against that database.
        MyBase.New("saas_language", "id", "ID", (New GARMEFEN.CSAASDB("")).ConnectionString, True)
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.Text)

    End Sub

    Public Overrides Function GetNewInstance() As Object
        Return New CLanguage()
    End Function

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        ' Stores the relation on the base class; there is no Return, so the function gives back
        ' Nothing.
        MyBase.MasterRelation = masterRelation

    End Function

    Protected Overrides Sub SetForeignObjectExposers()

    End Sub

    Protected Overrides Sub SetChildObjectExposers()

    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)

    End Sub

End Class
