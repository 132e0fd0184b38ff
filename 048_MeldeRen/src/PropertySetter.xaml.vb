Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Markup
Imports System.Windows.Media.Animation

Partial Public Class PropertySetter

    Event CloseClick()
    Event SetClick(sender As Object)
    Event ClearClick(sender As PropertySetter)
    Event ValuesChanged(NewValues As Collection(Of String))
    Private gCollFilterValues As Collection(Of String)
    Public Property FilterValues As Collection(Of String)
        Get
            Return gCollFilterValues
        End Get
        Set(value As Collection(Of String))
            gCollFilterValues = value
        End Set
    End Property

    '------------------------------------------------------------------
    'Constructor
    '------------------------------------------------------------------
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        If modCommon.IsEvo = True Or modCommon.IsPartner = True Then modCommon.MakeEvo(Me)
        Me.Height = 60

    End Sub

    '-----------------------------------------------------------------
    'Close form
    '-----------------------------------------------------------------

    Private Sub btnClose_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnClose.Click
        RaiseEvent CloseClick()
    End Sub

    '-----------------------------------------------------------------
    'Initialize Popup by filling the Title and the InitialValue
    'Optionally:
    'Initialize usercontol as Filter, then it will ask for a list of values by wich the data are filtered
    'Therefore a collection with value strings will be proposed, take this list only as an option
    '-----------------------------------------------------------------
    Public Sub InitPropertySetter(ByVal Title As String, ByVal InitialValue As String, Optional Filter As Boolean = False, Optional FilterValues As Collection(Of String) = Nothing)
        lblTitle.Content = Title
        txtValue.Text = InitialValue

        If Filter Then
            ' The filter layout needs the taller height to show the value list. The plain layout
            ' keeps 60, set in the constructor.
            Me.Height = 150
            borderValues.Margin = New Thickness(0, -6, 0, 0)
            ' Without proposals the list stays empty, and the FilterValues property keeps its
            ' earlier value.
            If Not FilterValues Is Nothing Then
                Me.FilterValues = FilterValues
                LoadValues()
            End If
        End If
    End Sub

    '-----------------------------------------------------------------
    'Show the filterproposals of the FilterValue collection in the Listbox
    '-----------------------------------------------------------------
    Private Sub LoadValues()
        For Each val As String In FilterValues
            lstValues.Items.Add(val)
        Next

    End Sub

    '-----------------------------------------------------------------
    'Use this procedure to set the value of the value textbox to something
    'different from the property value, e.g. the index number and not the index name
    '-----------------------------------------------------------------
    Public Sub SetTextboxValue(ByVal value As String)
        txtValue.Text = value
    End Sub

    '-----------------------------------------------------------------
    'Close this dialog
    '-----------------------------------------------------------------
    Public Sub CloseMe()
        RaiseEvent CloseClick()
    End Sub

    '-----------------------------------------------------------------
    'Set the value of the property with the one of the value textbox
    '-----------------------------------------------------------------
    Private Sub btnSet_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnSet.Click
        RaiseEvent SetClick(Me)
    End Sub

    '-----------------------------------------------------------------
    'Clear the value of the property and close the dialog
    '-----------------------------------------------------------------
    Private Sub btnClear_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnClear.Click
        RaiseEvent ClearClick(Me)
    End Sub

    '-----------------------------------------------------------------
    'Start an animation for the textbox to recieve a new list value
    '-----------------------------------------------------------------
    Private Sub btnAddValue_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnAddValue.Click
        ' Begin(Me) resolves the storyboard target "border" by name within this control.
        CType(Me.Resources("IntroValueAsker"), Storyboard).Begin(Me)
        ' While the asker is shown, the list and the set and clear actions stay locked until
        ' ValueEntered. The close button stays enabled.
        ToggleButtonsEnabled(False)
        txtNewValue.Focus()
    End Sub

    Private Sub ToggleButtonsEnabled(ByVal [switch] As Boolean)
        btnAddValue.IsEnabled = [switch]
        btnDeleteValue.IsEnabled = [switch]
        btnSet.IsEnabled = [switch]
        btnClear.IsEnabled = [switch]
    End Sub


    '-----------------------------------------------------------------
    'Hide the new value entering textbox and add the new value to the value list
    '-----------------------------------------------------------------
    Private Sub ValueEntered()
        ' The asker always fades out and the buttons always come back here, so every way of
        ' confirming an entry ends in the same state.
        CType(Me.Resources("OutroValueAsker"), Storyboard).Begin(Me)
        ToggleButtonsEnabled(True)

        Dim NewValue As String

        NewValue = txtNewValue.Text

        ' Empty input adds nothing, but the asker still hides. A one-character value is stored
        ' upper-cased ("a" becomes "A"); longer values keep their case ("ab" stays "ab").
        If NewValue.Length > 0 Then
            If NewValue.Length = 1 Then
                NewValue = UCase(NewValue)
            End If
            ' This changes the caller's collection itself, because only the reference was stored.
            ' The ValuesChanged event hands back that same instance.
            If FilterValues Is Nothing Then FilterValues = New Collection(Of String)
            FilterValues.Add(NewValue)
            lstValues.Items.Add(NewValue)
            RaiseEvent ValuesChanged(FilterValues)

        End If


        ' Cleared so that the next time the asker opens, it starts empty.
        txtNewValue.Text = ""
    End Sub

    '-----------------------------------------------------------------
    'Hide the new value entering textbox and add the new value to the value list
    '-----------------------------------------------------------------
    Private Sub btnOk_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnOk.Click
        ValueEntered()
    End Sub

    '-----------------------------------------------------------------
    'Hide the new value entering textbox and add the new value to the value list
    '-----------------------------------------------------------------
    Private Sub txtNewValue_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs) Handles txtNewValue.PreviewKeyDown
        ' Pressing Enter in the new-value box works the same as clicking OK.
        If e.Key = Input.Key.Return Then
            ValueEntered()
        End If
    End Sub

    '-----------------------------------------------------------------
    'Delete the selected value of the list
    '-----------------------------------------------------------------
    Private Sub btnDeleteValue_Click(sender As Object, e As Windows.RoutedEventArgs) Handles btnDeleteValue.Click
        ' With nothing selected the index is -1, and the click does nothing.
        If lstValues.SelectedIndex <> -1 Then
            ' FilterValues and lstValues hold the same entries in the same order. Remove from the
            ' collection first, because removing the list item changes SelectedIndex and the
            ' second removal would then use the wrong index.
            FilterValues.RemoveAt(lstValues.SelectedIndex)
            lstValues.Items.RemoveAt(lstValues.SelectedIndex)
            RaiseEvent ValuesChanged(FilterValues)
        End If

    End Sub

    Private Sub UserControl_Loaded(sender As Object, e As Windows.RoutedEventArgs) Handles Me.Loaded
        ' Captions are set on Loaded and replace the text given in the XAML.
        btnSet.Content = GetResValue("SELECT_PROPERTYSETTER", "Select")
        btnClear.Content = GetResValue("CLEAR_PROPERTYSETTER", "Clear")

        txtValues.Text = GetResValue("VALUES_PROPERTYSETTER", "Values")
    End Sub

End Class
