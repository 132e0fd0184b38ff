' XML-serializable row made of virtual cells plus the name of a column whose distinct values each
' call for a new row, with cells written as a "cells" element wrapping "cell" items.
Imports System.Xml.Serialization
Public Class VirtualRow
    Private mlstVirtualCells As New List(Of VirtualCell)
    Private mstrNewRowForEveryDistinctValueInColumn As String

	<XmlAttribute("newrowforeverydistinctvalueincolumn")>
    Public Property NewRowForEveryDistinctValueInColumn() As String
		Get
			Return mstrNewRowForEveryDistinctValueInColumn
		End Get
		Set(value As String)
			mstrNewRowForEveryDistinctValueInColumn = value
		End Set
	End Property

	<XmlArray("cells")>
    <XmlArrayItem("cell")>
    Public Property Cells() As VirtualCell()
		Get
			' The getter returns a new array each time, so editing it leaves the row unchanged,
			' while the setter clears and refills the list.
			Return mlstVirtualCells.ToArray
		End Get
		Set(value As VirtualCell())
			mlstVirtualCells.Clear()
			For Each objCell As VirtualCell In value
				mlstVirtualCells.Add(objCell)
			Next
		End Set
	End Property
End Class
