' A WPF user control for interactive what-if analysis, whose engine is the cWhatIf held in the
' DataContext of gridData. Parent sliders feed a whole group into the engine and then push the new
' value down to that group's child values. Child sliders feed a single group column instead.
' Scroll handlers keep the column headers and the group list aligned with the column data list,
' and the inner list boxes drop any selection as soon as it is made.
Imports System.Windows.Controls.Primitives

Imports System.Windows.Markup
Imports System.Windows.Media
Imports System.Windows.Controls

Partial Public Class WhatIfForms
	Inherits UserControl

#Region "Events"
	Public Delegate Sub CloseClickEventHandler()
	Public Event CloseClick As CloseClickEventHandler
	Public Delegate Sub MinimizeClickEventHandler()
	Public Event MinimizeClick As MinimizeClickEventHandler
	Public Delegate Sub ControlMovedEventHandler(ClickPosition As System.Windows.Point)
	Public Event ControlMoved As ControlMovedEventHandler
#End Region

	''' <summary>
	''' True only while sliderMain_ValueChanged is applying a parent value, so
	''' sliderChild_ValueChanged skips child value changes raised during that update.
	''' </summary>
	Private gBlnUpdatingChildren As Boolean

#Region "Properties"
	Public ReadOnly Property DataSource() As Evdavia.Engines.cWhatIf
		Get
			' Reads gridData's DataContext rather than this control's own, so gridData must hold a
			' cWhatIf before Loaded calls InitEngine.
			Return gridData.GetValue(DataContextProperty)
		End Get
	End Property
#End Region

#Region "Methods"
	Public Sub New()
		Me.InitializeComponent()

		If (modCommon.IsEvo Or modCommon.IsPartner) Then modCommon.MakeEvo(Me)
	End Sub

	Private Sub WhatIf_Loaded(sender As Object, e As System.Windows.RoutedEventArgs) Handles Me.Loaded
		DataSource.InitEngine()
		btnReset.Content = GetResValue("RESET_WHATIFFORMS", "Reset")
	End Sub
#End Region

#Region "Event Handlers"
	Private Sub btnClose_Click(sender As Object, e As System.Windows.RoutedEventArgs)
		RaiseEvent CloseClick()
	End Sub

	Private Sub Inner_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
		' Clearing the selection at once keeps items in the inner lists from ever staying
		' highlighted.
		CType(sender, ListBox).SelectedIndex = -1
	End Sub

	Private Sub lstInner_Loaded(sender As System.Object, e As System.Windows.RoutedEventArgs)
		CType(sender, ListBox).SelectedIndex = -1
	End Sub

	Private Sub ColumnData_Scrolled(sender As System.Object, e As System.Windows.Controls.ScrollChangedEventArgs)
		If e.HorizontalChange <> 0 Then
			' Assumes the template's first visual child is a Border wrapping the ScrollViewer.
			' Headers follow horizontal scrolling and groups follow vertical scrolling.
			Dim objScrollViewer As ScrollViewer = CType(VisualTreeHelper.GetChild(lstColumnHeaders, 0), Border).Child
			objScrollViewer.ScrollToHorizontalOffset(e.HorizontalOffset)
		End If

		If e.VerticalChange <> 0 Then
			Dim objScrollViewer As ScrollViewer = CType(VisualTreeHelper.GetChild(lstGroups, 0), Border).Child
			objScrollViewer.ScrollToVerticalOffset(e.VerticalOffset)
		End If
	End Sub

	Private Sub ListboxInner_SelectionChanged(sender As System.Object, e As System.Windows.Controls.SelectionChangedEventArgs)
		Dim lBox As ListBox = sender
		lBox.SelectedIndex = -1
	End Sub

	Private Sub CancelScroll(sender As System.Object, e As System.Windows.Controls.ScrollChangedEventArgs)
		' Forces the sender back to the column data's offsets, so only the column data viewer can
		' move the view.
		Dim sv As ScrollViewer = CType(VisualTreeHelper.GetChild(lstColumnData, 0), Border).Child
		Dim SenderScroll As ScrollViewer = CType(sender, ScrollViewer)

		If e.VerticalChange <> 0 Then SenderScroll.ScrollToVerticalOffset(sv.VerticalOffset)
		If e.HorizontalChange <> 0 Then SenderScroll.ScrollToHorizontalOffset(sv.HorizontalOffset)
	End Sub

	Private Sub gridItem_MouseMove(sender As System.Object, e As System.Windows.Input.MouseEventArgs)
		' Tag holds the row index, and selecting it in both lists highlights the group row and its
		' data row together.
		Dim Index As Integer = sender.Tag
		lstGroups.SelectedIndex = Index
		lstColumnData.SelectedIndex = Index
		lstColumnData.Focus()
	End Sub
	Private Sub gridItem_MouseDown(sender As System.Object, e As System.Windows.Input.MouseButtonEventArgs)
		lstColumnData.Focus()
	End Sub

	Private Sub sliderMain_ValueChanged(sender As System.Object, e As System.Windows.RoutedEventArgs)
		Dim Index As Integer = sender.Tag
		Dim Value As Double = sender.Value

		' The flag is set before both engine calls and cleared after them, so child changes caused
		' by UpdateChildValues are not analyzed as user edits.
		gBlnUpdatingChildren = True
		DataSource.AnalyzeGroup(Index, Value)

		'Update children based on new change in parents
		DataSource.UpdateChildValues(Index, Value)
		gBlnUpdatingChildren = False
	End Sub

	Private Sub sliderChild_ValueChanged(sender As System.Object, e As System.Windows.RoutedEventArgs)
		If gBlnUpdatingChildren = False Then
			' For example, a slider tagged 2 with attached tag 3 calls AnalyzeGroupColumn(2, 3,
			' value).
			Dim GroupIndex As Integer = sender.Tag
			Dim ColumnIndex As Integer = AttachedTag.GetObjectTag(sender)
			Dim Value As Double = sender.Value

			DataSource.AnalyzeGroupColumn(GroupIndex, ColumnIndex, Value)
		End If
	End Sub

	Private Sub btnReset_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnReset.Click
		DataSource.ResetValues()
	End Sub

	Private Sub btnMinimize_Click(sender As Object, e As System.Windows.RoutedEventArgs)
		RaiseEvent MinimizeClick()
	End Sub
#End Region

End Class
