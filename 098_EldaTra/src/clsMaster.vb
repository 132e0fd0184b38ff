' Entity for the "master" table. It holds a password and two numeric security settings.
' FENVELIN.CDataEntity does the data access. This class supplies the table name, the key column
' and the column-to-property mapping. It has no children, foreign objects or master relation.
Imports System
Imports System.Data.SqlClient


Public Class clsMaster
	Inherits FENVELIN.CDataEntity


	Private gStrPassword As String
	Public Property Password As String
		Get
			Return gStrPassword
		End Get
		Set(ByVal Value As String)
			gStrPassword = Value
		End Set
	End Property

	Private gIntSecurityOn As Integer
	Public Property SecurityOn As Integer
		Get
			Return gIntSecurityOn
		End Get
		Set(ByVal Value As Integer)
			gIntSecurityOn = Value
		End Set
	End Property

	Private gIntSecurityParadigm As Integer
	Public Property SecurityParadigm As Integer
		Get
			Return gIntSecurityParadigm
		End Get
		Set(ByVal Value As Integer)
			gIntSecurityParadigm = Value
		End Set
	End Property

	Public Sub New(ByVal ConnectionString As String)
		' The arguments give the table, the key column id and the property name Id it maps to.
		MyBase.New("master", "id", "Id", ConnectionString, True)
	End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)

	End Sub

	Protected Overrides Sub SetChildObjectExposers()
		' No children
	End Sub

	''' <summary>
	''' Properties are named by string, so renaming Password, SecurityOn or SecurityParadigm means
	''' changing the matching string here too.
	''' </summary>
	Protected Overrides Sub SetFieldPropertyMappings()
		AddFieldPropertyMap("pswd", "Password", FENVELIN.CData.SQLFormatEnum.cString)
		AddFieldPropertyMap("security_on", "SecurityOn", FENVELIN.CData.SQLFormatEnum.cNumeric)
		AddFieldPropertyMap("security_paradigm", "SecurityParadigm", FENVELIN.CData.SQLFormatEnum.cNumeric)
	End Sub

	Protected Overrides Sub SetForeignObjectExposers()
		' No foreign objects
	End Sub

	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		Return Nothing
	End Function

    ''' <summary>
    ''' Returns an empty entity of the same type on the same connection string.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New clsMaster(ConnectionString)
    End Function
End Class
