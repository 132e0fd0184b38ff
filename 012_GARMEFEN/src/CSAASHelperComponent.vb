' Maps rows of saas_software_install onto a CDataEntity. Each record holds a name, vendor, URL,
' description and install parameters for a piece of software. The base class reads and saves
' through the column mappings below. All relation hooks are left empty, so the entity stands alone
' with no master, children or foreign objects.
Imports FENVELIN

Public Class CSAASHelperComponent
    Inherits CDataEntity

    Private mstrName As String
    Private mstrVendor As String
    Private mstrUrl As String
    Private mstrDescription As String
    Private mstrInstallParams As String

    Public Sub New()
        ' Binds to saas_software_install, with key column id as property ID and the default
        ' CSAASDB connection string.
        MyBase.New("saas_software_install", "id", "ID", New CSAASDB().ConnectionString, True)
    End Sub

#Region " Properties "

    Public Property Name() As String
        Get
            Return mstrName
        End Get
        Set(ByVal Value As String)
            mstrName = Value
        End Set
    End Property

    Public Property Vendor() As String
        Get
            Return mstrVendor
        End Get
        Set(ByVal Value As String)
            mstrVendor = Value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return mstrUrl
        End Get
        Set(ByVal Value As String)
            mstrUrl = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return mstrDescription
        End Get
        Set(ByVal Value As String)
            mstrDescription = Value
        End Set
    End Property

    Public Property InstallParameters() As String
        Get
            Return mstrInstallParams
        End Get
        Set(ByVal Value As String)
            mstrInstallParams = Value
        End Set
    End Property

#End Region

    Public Overrides Sub AddChild(ByVal obj As Object)
        'no childs
    End Sub

    Public Overrides Function GetNewInstance() As Object
        Return New CSAASHelperComponent
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        'no childs
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        ' Unlike the other entities in this set, the key column id is also listed here, formatted
        ' as a string, besides being named in the constructor.
        MyBase.AddFieldPropertyMap("id", "ID", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("description", "Description", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("url", "URL", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("vendor", "Vendor", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("install_params", "InstallParameters", CData.SQLFormatEnum.eString)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        'no foreign tables
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        'no master
    End Function
End Class
