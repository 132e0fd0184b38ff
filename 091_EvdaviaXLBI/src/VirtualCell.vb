' Serializable cell description holding a column name, a literal value and a value calculation,
' each written by XmlSerializer as an attribute of the cell element, with no checks on any of
' them.
Imports System.Xml.Serialization
Public Class VirtualCell
	Private mstrColumnName As String
	Private mstrValue As String
	Private mstrValueCalc As String

	<XmlAttribute("columnname")>
	Public Property ColumnName() As String
		Get
			Return mstrColumnName
		End Get
		Set(value As String)
			mstrColumnName = value
		End Set
	End Property

	<XmlAttribute("value")>
	Public Property Value() As String
		Get
			Return mstrValue
		End Get
		Set(value As String)
			mstrValue = value
		End Set
	End Property

	<XmlAttribute("valuecalc")>
	Public Property ValueCalc() As String
		Get
			Return mstrValueCalc
		End Get
		Set(value As String)
			mstrValueCalc = value
		End Set
	End Property
End Class
