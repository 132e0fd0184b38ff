' Provides a toggle button with bindable text, button-checked and checkbox-checked state, stored
' as dependency properties. It re-raises the toggle's clicks as its own Click event. A click
' copies the toggle's state into IsButtonChecked before listeners hear about it.
Imports System.Windows
Imports System.Windows.Controls.Primitives
Imports FenlaVan

Partial Public Class GroupingComplexButtonMetro

	Public Event Click(ByVal sender As Object, ByVal e As System.Windows.RoutedEventArgs)

	Public Shared ReadOnly ButtonTextProperty As DependencyProperty = _
				  DependencyProperty.Register("ButtonText", _
				  GetType(String), GetType(GroupingComplexButtonMetro), New FrameworkPropertyMetadata(""))
	Public Shared ReadOnly IsButtonCheckedProperty As DependencyProperty = _
			  DependencyProperty.Register("IsButtonChecked", _
			  GetType(Boolean), GetType(GroupingComplexButtonMetro), New FrameworkPropertyMetadata(False))
	Public Shared ReadOnly IsCheckBoxCheckedProperty As DependencyProperty = _
			  DependencyProperty.Register("IsCheckBoxChecked", _
			  GetType(Boolean), GetType(GroupingComplexButtonMetro), New FrameworkPropertyMetadata(False))

	Public Sub New()
		InitializeComponent()
	End Sub

	Public Property ButtonText() As String
		Get
			Return GetValue(ButtonTextProperty)
		End Get

		Set(ByVal value As String)
			SetValue(ButtonTextProperty, value)
		End Set
	End Property

	Public Property IsButtonChecked() As Boolean
		Get
			Return CBool(CStr(GetValue(IsButtonCheckedProperty)))
		End Get
		Set(ByVal value As Boolean)
			SetValue(IsButtonCheckedProperty, value)
			' Only assignments through this CLR setter move the toggle. Values written straight to
			' the dependency property, such as by a binding, leave it unchanged.
			tbTest.IsChecked = value
		End Set
	End Property

	Public Property IsCheckBoxChecked() As Boolean
		Get
			Return CBool(CStr(GetValue(IsCheckBoxCheckedProperty)))
		End Get
		Set(ByVal value As Boolean)
			SetValue(IsCheckBoxCheckedProperty, value)
		End Set
	End Property

	Public Sub CheckButton()
		' Moves only the toggle. IsButtonChecked keeps its old value until the next click or
		' assignment.
		tbTest.IsChecked = True
	End Sub

	Public Sub UnCheckButton()
		tbTest.IsChecked = False
	End Sub

	Private Sub tbTest_Click(sender As System.Object, e As System.Windows.RoutedEventArgs) Handles tbTest.Click
		Dim bChecked = tbTest.IsChecked
		' Syncs the property before raising Click, so handlers read the new state.
		IsButtonChecked = bChecked
		RaiseEvent Click(Me, e)
		' Marking the click handled stops the inner routed click from bubbling beyond this
		' control.
		e.Handled = True
	End Sub

End Class
