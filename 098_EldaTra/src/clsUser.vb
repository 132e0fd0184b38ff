' Entity for user rows, with name, password, type id, a barred value and a user type stored in
' extra_1. FENVELIN.CDataEntity handles storage through the column map. The eUserType enum gives
' the names eStandard and eDCS to the values 0 and 1.
Imports System
Imports System.Data.SqlClient

''' <summary>
''' Maps one row of the accesor table, keyed by column id and exposed as Id. Unlike the other
''' entities, it first passes the connection string through GARMEFEN.CSAASDB.
''' </summary>
Public Class clsUser
	Inherits FENVELIN.CDataEntity

	Enum eUserType
		eStandard = 0
		eDCS = 1
	End Enum

	Private gStrName As String
	Public Property Name As String
		Get
			Return gStrName
		End Get
		Set(ByVal Value As String)
			gStrName = Value
		End Set
	End Property

	Private gStrPassword As String
	Public Property Password As String
		Get
			Return gStrPassword
		End Get
		Set(ByVal Value As String)
			gStrPassword = Value
		End Set
	End Property

	Private gIntTypeId As Integer
	Public Property TypeId As Integer
		Get
			Return gIntTypeId
		End Get
		Set(ByVal Value As Integer)
			gIntTypeId = Value
		End Set
	End Property

	Private gIntBarred As Integer
	Public Property Barred As Integer
		Get
			Return gIntBarred
		End Get
		Set(ByVal Value As Integer)
			gIntBarred = Value
		End Set
	End Property


	''' <summary>
	''' Long property stored in the generic extra_1 column. Compare it with eUserType values by
	''' number.
	''' </summary>
	Private mlngUserType As Long
	Public Property UserType() As Long
		Get
			Return mlngUserType
		End Get
		Set(ByVal value As Long)
			mlngUserType = value
		End Set
	End Property

	Public Sub New(ByVal ConnectionString As String)
		MyBase.New("accesor", "id", "Id", (New GARMEFEN.CSAASDB(ConnectionString)).ConnectionString, True)
	End Sub

    Public Overrides Sub AddChild(ByVal obj As Object)

	End Sub

	Protected Overrides Sub SetChildObjectExposers()
		' No children
	End Sub

	''' <summary>
	''' Password comes from the pswd column as a string. Extra_1 carries UserType.
	''' </summary>
	Protected Overrides Sub SetFieldPropertyMappings()
		AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.cString)
		AddFieldPropertyMap("pswd", "Password", FENVELIN.CData.SQLFormatEnum.cString)
		AddFieldPropertyMap("type_id", "TypeId", FENVELIN.CData.SQLFormatEnum.cNumeric)
		AddFieldPropertyMap("barred", "Barred", FENVELIN.CData.SQLFormatEnum.cNumeric)
		AddFieldPropertyMap("extra_1", "UserType", FENVELIN.CData.SQLFormatEnum.cNumeric)
	End Sub

	Protected Overrides Sub SetForeignObjectExposers()
		' No foreign objects
	End Sub

	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		Return Nothing
	End Function

    ''' <summary>
    ''' This entity's ConnectionString is fed back into the constructor, so it passes through
    ''' GARMEFEN.CSAASDB again.
    ''' </summary>
    Public Overrides Function GetNewInstance() As Object
        Return New clsUser(ConnectionString)
    End Function
End Class
