Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Friend Class frmSelectCombo
	Inherits System.Windows.Forms.Form
	
	Private maIDs As Object
	Private maDescs As Object
	Private maCodes As Object
	Public Cancelled As Boolean
	Public SelectedID As Object
	Public SelectedDesc As Object
	Public SelectedCode As Object
	
	
	''' <summary>
	''' Hide rather than Close keeps the instance alive so the caller can still read Cancelled and
	''' the Selected fields afterwards.
	''' </summary>
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
		Hide()
	End Sub
	
	Private Sub cmdOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOk.Click
		Dim lstItem As System.Windows.Forms.ListViewItem
        ' The focused row is taken, not a checked or selected one, so in multi-select mode OK
        ' still reports a single row.
        lstItem = lstSelect.FocusedItem
		If Not lstItem Is Nothing Then
			Cancelled = False
			' The ID column text must parse as an integer here.
			SelectedID = CInt(lstItem.Text)
			SelectedCode = lstItem.SubItems(1).Text
			SelectedDesc = lstItem.SubItems(2).Text
		Else
			' No focused row counts as a cancel, so the Selected fields keep their earlier values.
			Cancelled = True
		End If
		Hide()
	End Sub
	
	''' <summary>
	''' Call once per instance, because each call adds three more columns. IDs, Descs and Codes must
	''' share the same bounds.
	''' </summary>
	Public Sub Build(ByVal IDs As Object, ByVal Descs As Object, ByVal Codes As Object, ByVal Caption As String, Optional ByVal NameAlias As String = "Name", Optional ByVal IDAlias As String = "ID", Optional ByVal CodeAlias As String = "Code", Optional ByRef MultiSelects As Boolean = False, Optional ByRef MultiSelectDefaults As Object = Nothing)
        Dim lListCount, lCount As Integer
        Dim lstItem As ListViewItem
        Text = Caption
        ' At 96 DPI (15 twips per pixel), 500, 1200 and 3000 twips give widths of about 33, 80 and
        ' 200 pixels.
        With lstSelect
            ' Set Columns
            'UPGRADE_WARNING: TwipsToPixelsX has a new behavior.
            .Columns.Add(IDAlias).Width = CInt(VB6.TwipsToPixelsX(500))
            'UPGRADE_WARNING: TwipsToPixelsX has a new behavior.
            .Columns.Add(CodeAlias).Width = CInt(VB6.TwipsToPixelsX(1200))
            'UPGRADE_WARNING: TwipsToPixelsX has a new behavior.
            .Columns.Add(NameAlias).Width = CInt(VB6.TwipsToPixelsX(3000))
        End With


        ' save args locally
		maIDs = IDs
		maDescs = Descs
		maCodes = Codes
		
		lListCount = 1
		
		If MultiSelects Then
			' Only sized when MultiSelects is True, so MultiSelectedOptions must not be read
			' otherwise.
			ReDim mvntMultiOutputSelects(UBound(maIDs))
		End If
		
		For lCount = LBound(maIDs) To UBound(maIDs)
			If MultiSelects Then
				lstSelect.CheckBoxes = True
			End If
            lstItem = lstSelect.Items.Add(maIDs(lCount).ToString())
			With lstItem
				.Tag = lCount
				' A new item holds only its own text as subitem 0, so code and name are inserted
				' at 1 and 2.
				If .SubItems.Count > 1 Then
					.SubItems(1).Text = maCodes(lCount)
				Else
                    .SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, CStr(maCodes(lCount))))
                End If
				If .SubItems.Count > 2 Then
					.SubItems(2).Text = maDescs(lCount)
				Else
                    .SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, CStr(maDescs(lCount))))
                End If
			End With 
			If Not IsNothing(MultiSelectDefaults) Then
				If IsArray(MultiSelectDefaults) Then
					' Rows past the end of MultiSelectDefaults stay unchecked.
					If lCount <= UBound(MultiSelectDefaults) Then
						If MultiSelectDefaults(lCount) Then
							lstItem.Checked = True
						Else
							lstItem.Checked = False
						End If
					End If
				End If
			End If
			lListCount = lListCount + 1
		Next lCount
	End Sub
	
	
    Public ReadOnly Property MultiSelectedOptions() As Object
        Get
            Dim lCount As Integer
            Dim lListCount As Integer

            lListCount = 0
            ' Each list row goes to the array slot kept in its Tag, so a sorted list still reports
            ' against the right IDs.
            For lCount = LBound(mvntMultiOutputSelects) To UBound(mvntMultiOutputSelects)
                mvntMultiOutputSelects(lstSelect.Items(lListCount).Tag) = lstSelect.Items(lListCount).Checked
                lListCount = lListCount + 1
            Next

            Return mvntMultiOutputSelects
        End Get
    End Property

    Public ReadOnly Property UseReportCode As Boolean
        Get
            Return chkUseRepCode.CheckState = System.Windows.Forms.CheckState.Checked
        End Get
    End Property

    Private mvntMultiOutputSelects As Object


	
	Private Sub frmSelectCombo_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' If the lookup fails, the designer caption stays.
		On Error Resume Next
		chkUseRepCode.Text = GRES.CHKUSEREPORTCODE
	End Sub
	
	Private mlOldSelection As Integer
	
    Private Sub lstSelect_ColumnClick(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.ColumnClickEventArgs) Handles lstSelect.ColumnClick
        Dim T As ColumnHeader
        T = lstSelect.Columns(eventArgs.Column)
        ' Without an item sorter, the list is ordered by ID text whichever column is clicked.
        lstSelect.Sort()
        ' If the user clicks on the same column header, we will change the order of
        ' the sort. If the user clicks on a different column header, then we will
        ' initially sort in ascending order.
        If mlOldSelection = T.Index Then
            ' If this column has already been sorted, then reverse the sort order.
            If lstSelect.Sorting = System.Windows.Forms.SortOrder.Ascending Then
                lstSelect.Sorting = System.Windows.Forms.SortOrder.Descending
            Else
                lstSelect.Sorting = System.Windows.Forms.SortOrder.Ascending
            End If
        Else
            ' If this is a new column, set the sort order to ascending.
            lstSelect.Sorting = System.Windows.Forms.SortOrder.Ascending
        End If
        ' Save the column number that was clicked for use the next time a
        ' ColumnClick event occurs.
        mlOldSelection = T.Index
    End Sub

    Private Sub lstSelect_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstSelect.DoubleClick
        ' A double-click confirms the focused row the same way OK does.
        cmdOk_Click(cmdOk, New System.EventArgs())
    End Sub

    Private Sub lstSelect_ItemClick(ByVal Item As System.Windows.Forms.ListViewItem)
        If Item.SubItems(1).Text > "" Then
            chkUseRepCode.CheckState = System.Windows.Forms.CheckState.Checked
        Else
            chkUseRepCode.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
    End Sub
End Class
