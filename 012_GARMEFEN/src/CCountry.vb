' Maps a row of saas_country, keyed on id, to an entity whose Name comes from the name column, and
' adds lookups to its currencies. Currency and SiteCurrency each filter a link entity on
' FKCountryID equal to this country's ID and take the first match. They then load a
' CSAASCurrencyMaster by the link's currency key. The result is cached in a field, so the queries
' run only on the first read.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Public Class CCountry 
	Inherits FENVELIN.CDataEntity


	Private mstrName As String

	Private mobjCurrency As CSAASCurrencyMaster
	Private mobjSiteCurrency As CSAASCurrencyMaster

	''' <summary>
	''' Typed as Object but stored as a String through CStr, so any assigned value is converted when
	''' set.
	''' </summary>
	Public Property Name() As Object
		Get
			Return mstrName
		End Get
		Set(ByVal Value As Object)
			mstrName = CStr(Value)
		End Set
	End Property

	Public ReadOnly Property SiteCurrency() As CSAASCurrencyMaster
		Get
			If mobjSiteCurrency Is Nothing Then
				Dim objCountryCurrency As New CSAASCountrySiteCurrency
				Dim filter As FENVELIN.CDataEntityFilter

				filter = objCountryCurrency.GetNewFilter
				filter.AddExpression(Nothing, _
					New FENVELIN.CDataEntityProperty("FkCountryID"), _
					New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.eEquals), _
					ID)

	            ' Only the first matching link row is used, even if several exist for the country.
	            objCountryCurrency = DirectCast(objCountryCurrency.GetListOf(filter).Item(0), CSAASCountrySiteCurrency)
	            mobjSiteCurrency = New CSAASCurrencyMaster
	            mobjSiteCurrency.GetByID(objCountryCurrency.FKCurrencyID)
			End If

			Return mobjSiteCurrency

		End Get
	End Property

	Public ReadOnly Property Currency() As CSAASCurrencyMaster
		Get
			If mobjCurrency Is Nothing Then
				Dim objCountryCurrency As New CSAASCountryCurrency
				Dim filter As FENVELIN.CDataEntityFilter
				filter = objCountryCurrency.GetNewFilter
				filter.AddExpression(Nothing, _
					 New FENVELIN.CDataEntityProperty("FKCountryID"), _
					 New FENVELIN.CDEExprOperator(FENVELIN.CDEExprOperator.Types.eEquals), _
					 ID)

               objCountryCurrency = DirectCast(objCountryCurrency.GetListOf(filter).Item(0), CSAASCountryCurrency)
	            mobjCurrency = New CSAASCurrencyMaster
	            mobjCurrency.GetByID(objCountryCurrency.FKCurrencyMasterID)
			End If

			Return mobjCurrency

		End Get
	End Property

	Public Sub New()

		' The connection string comes from a new CSAASDB instance rather than from the caller.
		MyBase.New("saas_country", "id", "ID", New CSAASDB("").ConnectionString, True)

	End Sub

	Protected Overrides Sub SetFieldPropertyMappings()
		' Binds the name column to the Name property, formatted as a string in SQL.
		MyBase.AddFieldPropertyMap("name", "Name", FENVELIN.CData.SQLFormatEnum.eString)
	End Sub

	Public Overrides Function GetNewInstance() As Object
		Return New CCountry
	End Function

	Public Overrides Function SetMasterRelationShip(ByVal masterRelation As Object) As Object
		MyBase.MasterRelation = masterRelation
	End Function

	Protected Overrides Sub SetForeignObjectExposers()

	End Sub

	Protected Overrides Sub SetChildObjectExposers()
	End Sub

	Public Overrides Sub AddChild(ByVal obj As Object)

	End Sub
End Class
