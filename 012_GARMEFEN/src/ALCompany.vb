Imports FENVELIN

''' <summary>
''' A company of the data warehouse, company_dim, with the end of its twelfth period (the end of
''' its financial year).
''' </summary>
Public Class ALCompany
    Inherits CDataEntity

    Private mdtPeriod12End As Date

    Public Property Period12End() As Date
        Get
            Period12End = mdtPeriod12End
        End Get
        Set(ByVal value As Date)
            mdtPeriod12End = value
        End Set
    End Property

    Public Sub New(ByVal ConnectionString As String)
        MyBase.New("company_dim", "id", "ID", ConnectionString, True)
    End Sub

    Public Overrides Function GetNewInstance() As Object
        GetNewInstance = New ALCompany(ConnectionString)
    End Function

    Protected Overrides Sub SetFieldPropertyMappings()
        AddFieldPropertyMap("per12_end", "Period12End", CData.SQLFormatEnum.SQLDate)
    End Sub

    Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
        Me.MasterRelation = masterRelation
    End Function

    Protected Overrides Sub SetForeignObjectExposers()
    End Sub

    Protected Overrides Sub SetChildObjectExposers()
    End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)
    End Sub

End Class
