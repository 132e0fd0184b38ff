''' <summary>
''' A user control that shows the current choice in a text box and drops a panel below it holding
''' either a single-select list or a checked list, depending on MultiSelections. Clicking the text
''' box or image grows the control and panel in steps up to MaxDropDownHeight. Clicking again,
''' picking an item, the OK link or ForceClose writes the choice into the text box, collapses the
''' panel, and raises DropDownSizeChanged and then SelectionTextChanged. The text box holds a
''' quoted, comma-joined visual form, which Selection converts to and from a stored form joined by
''' DbSeperator.
''' </summary>
Public Class DropDownListSelection


#Region "Properties"
    Private _dataColumn As String
    Private _multiselect As Boolean = False
    ''' <summary>
    ''' Raised after every commit, even when the text did not change.
    ''' </summary>
    Public Event SelectionTextChanged As EventHandler
    Dim _bindingList As New List(Of SelectingObjects)
    <System.ComponentModel.Description("Can Select Multiple Items")> _
    Public Property MultiSelections() As Boolean
        Get
            Return _multiselect
        End Get
        Set(value As Boolean)
            _multiselect = value
            ' Changing the mode only swaps which list is visible inside the panel; it neither
            ' repopulates nor resizes it.
            ShowRelivantList()
        End Set
    End Property
    Public ReadOnly Property isOpen()
        Get
            ' The panel counts as open only while it has positive height; closing sets it back to
            ' zero.
            Return Not pnlLists.Height <= 0
        End Get
    End Property
    Public Event DropDownSizeChanged As Action
    Public Sub ShowRelivantList()
        If MultiSelections Then
            ShowChkItems()
        Else
            ShowLstItems()
        End If
    End Sub
    Private _maxDropDownHeight As Integer = 150
    ''' <summary>
    ''' The height restored on collapse is this fixed value, not the text box height used in Loaded.
    ''' </summary>
    Private _originalHeight As Integer = 26


    <System.ComponentModel.Description("Max Height on List")> _
    Public Property MaxDropDownHeight() As Integer
        Get
            Return _maxDropDownHeight
        End Get
        Set(value As Integer)
            _maxDropDownHeight = value
        End Set
    End Property
    Public Property Selection() As String
        Get
            ' For example, "'a', 'b'" becomes "'a@@,@@b'" after the separator swap, then "a@@,@@b"
            ' once the outer quotes are stripped.
            Return getDBStringFromVisual(txtSelected.Text)
        End Get
        Set(value As String)
            txtSelected.Text = getVisualStringFromDB(value)
        End Set
    End Property
    Public Property DataColumn() As String
        Get
            Return Nothing
        End Get
        Set(value As String)
        End Set
    End Property
    Public ItemsToSelectFrom As List(Of SelectingObjects)

#End Region





    Public DbSeperator As String = "@@,@@"
    Public visualSeperator As String = "', '"

    Public Sub New()
        InitializeComponent()

        ItemsToSelectFrom = New List(Of SelectingObjects)
        ShowRelivantList()
    End Sub
    Public Function getDBStringFromVisual(visualString As String) As String
        Dim tempString As String = visualString.Replace(visualSeperator, DbSeperator)
        ' Quotes are stripped only when both ends carry one, so plain single-select text passes
        ' through unchanged.
        If tempString.StartsWith("'") And tempString.EndsWith("'") Then
            tempString = tempString.Substring(1, tempString.Length - 2)
        End If
        Return tempString
    End Function
    Public Function getVisualStringFromDB(dbString As String) As String
        ' Empty input gives empty text rather than "''", so an empty selection round-trips as
        ' empty.
        If String.IsNullOrEmpty(dbString) Then
            Return ""
        Else
            Return "'" + dbString.Replace(DbSeperator, visualSeperator) + "'"
        End If
    End Function
    Public Sub NoItemsAvailable()
        txtSelected.Text = "No Items Available"
    End Sub
    Private Sub Loaded() Handles Me.Load
        txtSelected.Width = Me.Width
        lstItems.Dock = DockStyle.Fill
        pnlMulitSelect.Dock = DockStyle.Fill

        lstItems.Hide()
        pnlMulitSelect.Hide()
        ' Starts collapsed, with the control as tall as the text box and the panel at zero height,
        ' so isOpen is false until the first drop-down.
        Me.Height = txtSelected.Height
        pnlLists.Height = 0
        ShowRelivantList()

    End Sub
    Private Sub ShowChkItems()
        pnlLists.Show()
        pnlMulitSelect.Show()
        lstItems.Hide()
    End Sub
    Private Sub ShowLstItems()
        pnlLists.Show()
        pnlMulitSelect.Hide()
        lstItems.Show()
    End Sub
#Region "DropDownFuncs"
    Private Sub DropDownTheList()
        If MultiSelections Then
            DropDownCheckedList()
        Else
            DropDownList()
        End If
        RaiseEvent DropDownSizeChanged()
    End Sub


    Private Function GetBindingSource() As BindingSource
        Dim bs As New BindingSource()
        bs.DataSource = ItemsToSelectFrom

    End Function

    Private Sub PopulateDropDownList()
        lstItems.Items.Clear()
        For Each item As SelectingObjects In ItemsToSelectFrom
            lstItems.Items.Add(item.Text)
        Next
    End Sub
    Private Sub PopulateCheckedDropDownList()
        chkListItems.Items.Clear()

        Dim checkedList = New List(Of String)()
        ' An empty Selection splits into one empty entry, which matches only an item whose text is
        ' empty.
        checkedList.AddRange(Selection.Split(New String() {DbSeperator}, StringSplitOptions.None))

        Dim itemNames As IEnumerable(Of String) = checkedList.Select(Function(i As String) i.Trim())
        For Each Item As SelectingObjects In ItemsToSelectFrom
            ' Matching is exact and case-sensitive against the trimmed stored parts, so items with
            ' equal text get the same check state.
            Dim bIsChecked As Boolean = itemNames.Contains(Item.Text)

            chkListItems.Items.Add(Item.Text, bIsChecked)

        Next
    End Sub
    Private Sub DropDownList()
        PopulateDropDownList()
        DropDownWindowAndGivenList(lstItems)
    End Sub
    Private Sub DropDownCheckedList()
        PopulateCheckedDropDownList()
        DropDownWindowAndGivenList(chkListItems)
    End Sub
    Private Sub DropDownWindowAndGivenList(givenList As ListBox)
        Dim incStep As Integer = 10
        Dim currentHeight As Integer = 0
        Dim differenceHeight As Integer
        ' For example, 5 items of 15 px with tblTop at 26 and lnkOK at 20 give 121 in multi-select
        ' mode and 101 otherwise.
        Dim totalHeight As Integer = CInt(IIf(MultiSelections, givenList.Items.Count * givenList.ItemHeight + tblTop.Height + lnkOK.Height, givenList.Items.Count * givenList.ItemHeight + tblTop.Height))
        Dim liftHeight As Integer = CInt(IIf(MaxDropDownHeight > totalHeight, totalHeight, MaxDropDownHeight))

        ' With liftHeight 101, ten steps add 10 each to reach 100; the eleventh step adds 101 -
        ' 100 = 1. The growth is added to the current heights, so this relies on being called only
        ' while collapsed, as txtClicked ensures.
        While currentHeight < liftHeight
            currentHeight += incStep
            differenceHeight = CInt(IIf(currentHeight < liftHeight, incStep, liftHeight - (currentHeight - incStep)))
            Me.Height += differenceHeight
            pnlLists.Height += differenceHeight
        End While

    End Sub
    Private Sub LiftWindowAndGivenList(givenList As Control)
        ' Both lists live in pnlLists, so collapsing the panel hides either one; the argument is
        ' not used.
        pnlLists.Height = 0
        Me.Height = _originalHeight
    End Sub
#End Region


#Region "EventsAndCalls"
    Private Sub ChangeTextAndMoveUpList()
        Dim tempStr As String
        If MultiSelections Then
            For Each Item In chkListItems.Items
                ' Each checked entry is matched to every source item with equal text, and its
                ' check state is copied into Selected.
                For Each SelectingItem In ItemsToSelectFrom.Where(Function(candidate) candidate.Text.Equals(Item.ToString))
                    SelectingItem.Selected = chkListItems.GetItemCheckState(chkListItems.Items.IndexOf(Item))
                Next
            Next
            ' Joins selected items in source order; with a and c selected this gives "a@@,@@c",
            ' shown as "'a', 'c'".
            tempStr = String.Join(DbSeperator, From item In ItemsToSelectFrom Where item.Selected Select item.Text)
            txtSelected.Text = getVisualStringFromDB(tempStr)
            LiftWindowAndGivenList(chkListItems)
        Else
            Try
                If lstItems.SelectedItem = Nothing Then
                    txtSelected.Text = String.Empty
                Else
                    ' Single-select text is written without quotes, which Selection returns
                    ' unchanged.
                    txtSelected.Text = lstItems.SelectedItem.ToString()
                End If
            Catch ex As Exception
                'It probably was removed during an update part
            End Try
            LiftWindowAndGivenList(lstItems)
        End If
        ' Raised after the collapse, so handlers see the closed height.
        RaiseEvent DropDownSizeChanged()
        RaiseEvent SelectionTextChanged(Me, New EventArgs)
    End Sub
    Private Sub SelectionChanged() Handles lstItems.SelectedIndexChanged
        ChangeTextAndMoveUpList()
    End Sub
    Private Sub txtClicked() Handles txtSelected.Click, DropDownImage.Click
        If ItemsToSelectFrom.Count > 0 Then
            ' While the list is open a click commits and closes it; otherwise it opens. With no
            ' items the click does nothing.
            If pnlLists.Height <> 0 And pnlLists.Visible Then
                ChangeTextAndMoveUpList()
            Else
                DropDownTheList()
            End If
        End If

    End Sub
    Private Sub WhenResizeOccured() Handles Me.Resize
        tblTop.Width = Me.Width
        pnlLists.Width = Me.Width
        ' Places the panel 17 px above the bottom of tblTop, so the two overlap.
        pnlLists.Top = tblTop.Height - 17
        pnlLists.Width = Me.Width
    End Sub
#End Region
    Private Sub SelectionChanged(sender As Object, e As EventArgs) Handles lstItems.SelectedIndexChanged

    End Sub

    Private Sub lstItems_DrawItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles lstItems.DrawItem
        Dim index As Integer = e.Index
        With e.Graphics
            .DrawRectangle(Pens.Black, e.Bounds)
            .DrawString(lstItems.Items(e.Index).ToString(), e.Font, Brushes.Black, e.Bounds, StringFormat.GenericDefault)
            e.DrawFocusRectangle() 'draws a rectangle for the focused item
        End With
    End Sub

    ''' <summary>
    ''' The OK link commits the checked state and collapses the list.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkOK.LinkClicked, lnkOK.LinkClicked
        ChangeTextAndMoveUpList()
    End Sub
    ''' <summary>
    ''' Commits and raises both events even when the list is already closed; in multi-select mode it
    ''' reads the checked list as last populated.
    ''' </summary>
    Public Sub ForceClose()

        ChangeTextAndMoveUpList()
    End Sub
End Class
''' <summary>
''' One choosable entry: Text is what is shown and matched, and Selected holds the committed check
''' state.
''' </summary>
<System.Serializable()> Public Class SelectingObjects
    Public Property Text As String
    Public Property Selected As String

    Public Sub New()

    End Sub
    ''' <summary>
    ''' An entry created from text alone starts unselected.
    ''' </summary>
    Public Sub New(ByVal _text As String)
        Me.Text = _text
        Me.Selected = False
    End Sub
    Public Sub New(ByVal _text As String, ByVal _select As Boolean)
        Me.Text = _text
        Me.Selected = _select
    End Sub
End Class
