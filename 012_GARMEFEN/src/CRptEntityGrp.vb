' Presents a fixed list of seven report entity groups as an IBrowsable with a row cursor, built in
' memory by Refresh rather than read from a database. ThisID, set before Refresh, narrows the list
' to a single group. Children hands out one CRptEntity whose Parent is this object, so that
' entity's load query is restricted to the group row this cursor is on.
Option Strict Off
Option Explicit On
Friend Class CRptEntityGrp
	Implements IBrowsable
	
	Private dvData As DataView
	Private miCurrRow As Integer
	Private moChildren As IBrowsable
	Private moParent As IBrowsable
	Private mstrFilter As String
	Private mlngThisRptEntityGrpID As Long
	
	Private ReadOnly Property Children As IBrowsable Implements IBrowsable.Children
		Get
			' Created once and reused. Parent is reset on every read, so the child always points
			' back here.
			If moChildren Is Nothing Then
				moChildren = New CRptEntity
			End If
			' The child's query reads Parent.ID from this object's current row, so move this
			' cursor before refreshing the child.
			moChildren.Parent = Me
			Children = moChildren
		End Get
	End Property
	
	Private ReadOnly Property EOF As Boolean Implements IBrowsable.EOF
		Get
			' True only when the cursor equals Count exactly.
			If miCurrRow = dvData.Count Then
				EOF = True
			Else
				EOF = False
			End If
		End Get
	End Property
	
	Private ReadOnly Property ID As Integer Implements IBrowsable.ID
		Get
			ID = dvData.Item(miCurrRow)("ID")
		End Get
	End Property
	
	Private Sub MoveFirst() Implements IBrowsable.MoveFirst
		miCurrRow = 0
	End Sub
	
	Private Sub MoveLast() Implements IBrowsable.MoveLast
		miCurrRow = dvData.Count - 1
	End Sub
	
	Private Sub MoveNext() Implements IBrowsable.MoveNext
		miCurrRow = miCurrRow + 1
	End Sub
	
	Private Sub MovePrevious() Implements IBrowsable.MovePrevious
		miCurrRow = miCurrRow - 1
	End Sub
	
	Private ReadOnly Property Name As String Implements IBrowsable.Name
		Get
			Name = dvData.Item(miCurrRow)("Name")
		End Get
	End Property
	
	Private Property Parent As IBrowsable Implements IBrowsable.Parent
		Get
			Parent = moParent
		End Get
		Set(value As IBrowsable)
			moParent = value
		End Set
	End Property
	
	Private Sub Refresh() Implements IBrowsable.Refresh
		
		Dim loDT As DataTable
		Dim loDC As DataColumn
		Dim loDR As DataRow
		
		If Not dvData Is Nothing Then
			dvData.Dispose()
			dvData = Nothing
		End If
		' Rebuilding discards any SSeek position and any earlier filter.
		miCurrRow = 0
		loDT = New DataTable
		loDC = New DataColumn
		loDC.ColumnName = "ID"
		
		' The ID column is Int16, so group values must fit that range.
		loDC.DataType = System.Type.GetType("System.Int16")
		loDT.Columns.Add(loDC)
		
		loDC = New DataColumn
		loDC.ColumnName = "name"
		loDC.DataType = System.Type.GetType("System.String")
		loDT.Columns.Add(loDC)
		
		loDR = loDT.NewRow
		loDR("ID") = enumRptEntityGroups.eSourceContainer
		loDR("Name") = "Source Container"
		loDT.Rows.Add(loDR)
		
		loDR = loDT.NewRow
		loDR("ID") = enumRptEntityGroups.eDisplay
		loDR("Name") = "Columns"
		loDT.Rows.Add(loDR)
		
		loDR = loDT.NewRow
		loDR("ID") = enumRptEntityGroups.eFilter
		loDR("Name") = "Filters"
		loDT.Rows.Add(loDR)
		
		loDR = loDT.NewRow
		loDR("ID") = enumRptEntityGroups.eParameter
		loDR("Name") = "Parameters"
		loDT.Rows.Add(loDR)
		
		loDR = loDT.NewRow
		loDR("ID") = enumRptEntityGroups.eSort
		loDR("Name") = "Sort Fields"
		loDT.Rows.Add(loDR)
		
		loDR = loDT.NewRow
		loDR("ID") = enumRptEntityGroups.eAggFilter
		loDR("Name") = "Aggregate Filters"
		loDT.Rows.Add(loDR)
		
		loDR = loDT.NewRow
		loDR("ID") = enumRptEntityGroups.eUnionChildReport
		loDR("Name") = "Union Sub Reports"
		loDT.Rows.Add(loDR)
		
		' No sort is set, so rows stay in the order they were added above.
		dvData = loDT.DefaultView
		
		If mlngThisRptEntityGrpID <> -1 Then
			
			' Any ThisID other than -1, including the unset 0, filters the view to the row with
			' that ID. -1 shows all seven groups.
			dvData.RowFilter = "ID = " & mlngThisRptEntityGrpID
		End If
	End Sub
	
	Private Function SSeek(ByVal ID As Long) As Boolean Implements IBrowsable.SSeek
		
        Dim blnFound As Boolean

        ' Also clears the ThisID filter, so after a seek all seven rows are visible.
        dvData.RowFilter = ""
		miCurrRow = -1
		blnFound = False
		' Linear scan. On a miss the cursor ends on the last row and False is returned.
		Do While Not blnFound And miCurrRow < dvData.Count - 1
			miCurrRow = miCurrRow + 1
			If dvData.Item(miCurrRow)("ID") = ID Then
				blnFound = True
			End If
		Loop 
		SSeek = blnFound
	End Function
	
	Private Function CastMe() As Object Implements IBrowsable.CastMe
	End Function
	
	Public Sub New()
		
	End Sub
	
	Private ReadOnly Property NoData As Boolean Implements IBrowsable.NoData
		Get
			NoData = IIf(dvData.Count = 0, True, False)
		End Get
	End Property
	
	Private ReadOnly Property raw_data As DataRowView Implements IBrowsable.raw_data
		Get
			
			raw_data = dvData.Item(miCurrRow)
		End Get
	End Property
	
	Public Property ThisID As Integer
		Get
			' Backed by a Long field but exposed as Integer. Refresh reads it.
			ThisID = mlngThisRptEntityGrpID
		End Get
		Set(value As Integer)
			mlngThisRptEntityGrpID = value
		End Set
	End Property
	
	Public Function CastBrowsable() As IBrowsable
		Dim loICast As ICast
		loICast = New ICast
		CastBrowsable = loICast.CastXBrowsable(Me)
	End Function
End Class
