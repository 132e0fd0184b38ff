' Represents a currency master row from saas_currencymaster, holding a code, symbol and
' description, read through the CDataEntity base. The three values are read-only to callers. Each
' has a protected _setreadonlyprop_ method that is the only writer of its field.
' SetFieldPropertyMappings ties the code, symbol and description columns to the same-named
' properties. AddChild ignores its argument, and SetMasterRelationShip only records the master
' object.
Imports FENVELIN
<ALAuditableDataEntityAttribute()> Public Class CSAASCurrencyMaster : Inherits CDataEntity
    'Declare member vars
    Private mstrCode As String
    Private mstrSymbol As String
    Private mstrDescription As String

    Public Sub New()
        MyBase.New("saas_currencymaster", "id", "ID", New CSAASDB("").ConnectionString, True)
    End Sub

    ReadOnly Property Code As String
        Get
            Return mstrCode
        End Get
    End Property

    ''' <summary>
    ''' Only this protected method, or a subclass, can change Code. The same pattern backs Symbol
    ''' and Description below.
    ''' </summary>
    Protected Sub _setreadonlyprop_Code(code As String)
        mstrCode = code
    End Sub

    ReadOnly Property Symbol As String
        Get
            Return mstrSymbol
        End Get
    End Property

    Protected Sub _setreadonlyprop_Symbol(symbol As String)
        mstrSymbol = symbol
    End Sub

    ReadOnly Property Description As String
        Get
            Return mstrDescription
        End Get
    End Property

    Protected Sub _setreadonlyprop_Description(description As String)
        mstrDescription = description
    End Sub

    Overrides Sub AddChild(obj As Object)
        ' Do nothing
    End Sub

    Overrides Function GetNewInstance() As Object
        Return New CSAASCurrencyMaster
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        ' Do nothing
    End Sub

    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("code", "Code")
        MyBase.AddFieldPropertyMap("symbol", "Symbol")
        MyBase.AddFieldPropertyMap("description", "Description")
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()
        ' Do nothing
    End Sub

    Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        MyBase.MasterRelation = masterRelation
    End Function
End Class
