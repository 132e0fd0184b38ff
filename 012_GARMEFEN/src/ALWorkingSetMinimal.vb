' A small data entity for the working_set table, keyed on its id column, that carries only the
' name and guid_key columns through the Name and GuidKey properties. The constructor passes table,
' key and connection details to CDataEntity, and SetFieldPropertyMappings tells the base which
' column feeds which property. The child, foreign-object and master-relation hooks are left empty.
' GetNewInstance builds a fresh instance on the same connection string.
Option Explicit On 

Imports System.Diagnostics.Debug
Imports System.Data.OleDb
Imports System.Xml.XPath
Public Class ALWorkingSetMinimal
	Inherits FENVELIN.CDataEntity

	Private mstrName As String = ""
	Public Property Name As String
		Get
			Return Me.mstrName
		End Get
		Set(value As String)

			Me.mstrName = value
		End Set
	End Property

	Private mstrGUIDKey As String
	Public Property GuidKey As String
		Get
			Return Me.mstrGUIDKey
		End Get
		Set(value As String)

			Me.mstrGUIDKey = value
		End Set
	End Property

	Public Sub New(ConnectionString As String)

		MyBase.New("working_set", "id", "ID", ConnectionString, True)

	End Sub

	Protected Overrides Sub SetChildObjectExposers()

	End Sub

	Protected Overrides Sub SetFieldPropertyMappings()

		' The second argument must match a Property name declared above, and the third gives the
		' SQL format type used for the column.
		MyBase.AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.StringType)
		MyBase.AddFieldPropertyMap("guid_key", "GuidKey", FENVELIN.CData.SQLFormatEnum.StringType)

	End Sub

	Protected Overrides Sub SetForeignObjectExposers()

	End Sub

	Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object

	End Function

	Public Overrides Sub AddChild(obj As Object)

	End Sub

	Public Overrides Function GetNewInstance() As Object

		' A new instance gets only the connection string; Name and GuidKey start at their
		' defaults.
		Return New ALWorkingSetMinimal(Me.ConnectionString)

	End Function

End Class
