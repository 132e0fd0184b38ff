''' <summary>
''' A UserControl that shows the list inside its own bounds: while dropped it grows taller and wider
''' and moves left, and it shrinks back on close.
''' </summary>
Friend Class MetroStyleDropDownPicker
    Inherits System.Windows.Forms.UserControl

    Public Event SelectionChanged As EventHandler

#Region " CONSTRUCTOR "
    Sub New()
        InitializeComponent()

        AddHandler Me.MouseLeave, AddressOf Me_MouseLeave
        AddHandler Me.lblSelectedText.MouseLeave, AddressOf Me_MouseLeave
        AddHandler Me.pnlSelected.MouseLeave, AddressOf Me_MouseLeave

        ' Without this, an "&" in the selected text would be taken as an access-key marker and not
        ' shown.
        Me.lblSelectedText.UseMnemonic = False

    End Sub

    Private Sub Me_MouseLeave(sender As Object, e As EventArgs)

        If mblnIsDropped = True Then
            'Get the location point of the top left corner of this control:
            Dim pointlocation As Point = Me.PointToScreen(New Point(0, 0))
            Dim mousepos As Point = MousePosition

            If (mousepos.X > pointlocation.X AndAlso mousepos.X < pointlocation.X + Me.Width - 3 AndAlso _
                mousepos.Y > pointlocation.Y AndAlso mousepos.Y < pointlocation.Y + Me.Height - 3) = True Then
            Else
            End If

        End If

    End Sub
#End Region

#Region " PROPERTIES "
    ''' <summary>
    ''' This is the live list, not a copy. Changes appear on the next drop, and the width only
    ''' adapts after RefreshForItems is called.
    ''' </summary>
    Public ReadOnly Property Items() As List(Of String)
        Get
            Return mlstItems
        End Get
    End Property

    ''' <summary>
    ''' Read when the list opens and on each hover over the selected text.
    ''' </summary>
    Public Property HoverColor() As Color
        Get
            Return mclrHoverColor
        End Get
        Set(ByVal value As Color)
            mclrHoverColor = value
        End Set
    End Property

    Public Property BorderColor() As Color
        Get
            Return Me.pnlSelected.BorderColor
        End Get
        Set(ByVal value As Color)
            Me.pnlSelected.BorderColor = value
        End Set
    End Property

    Public Property TextColor() As Color
        Get
            Return Me.lblSelectedText.ForeColor
        End Get
        Set(ByVal value As Color)
            Me.lblSelectedText.ForeColor = value
        End Set
    End Property

    ''' <summary>
    ''' Setting this closes an open list first, so the control is back at its undropped size and
    ''' position.
    ''' </summary>
    Public Property SelectedText() As String
        Get
            Return mstrSelectedText
        End Get
        Set(ByVal value As String)
            Me.UnDropDown()
            mstrSelectedText = value


            Me.RefreshDisplaySelectedText()
        End Set
    End Property

    ''' <summary>
    ''' Read only when the list opens. Null or empty shows the default header text.
    ''' </summary>
    Public Property ListHeaderText() As String
        Get
            Return mstrListHeaderText
        End Get
        Set(ByVal value As String)
            mstrListHeaderText = value
        End Set
    End Property

    ''' <summary>
    ''' Changes both the list height (one row fewer) and where the items start.
    ''' </summary>
    Public Property DisableListHeader() As Boolean
        Get
            Return mbDisableListHeader
        End Get
        Set(ByVal value As Boolean)
            mbDisableListHeader = value
        End Set
    End Property

    Public Property UseCustomWidth() As Boolean
        Get
            Return mbUseCustomWidth
        End Get
        Set(ByVal value As Boolean)
            mbUseCustomWidth = value
        End Set
    End Property
#End Region

#Region " PRIVATE INNER VARIABLES "
    Private mlstItems As New List(Of String)
    Private mpnlDropDownContainer As MetroStylePanel
    Private mlblListHeaderText As Label
    Private mpnlListHeaderSeparator As Panel
    Private mlbxItems As MetroStyleList

    Private mstrListHeaderText As String
    Private mbDisableListHeader As Boolean = False
    Private mbUseCustomWidth As Boolean = False
    '^^For if the user wants to use their width, get the '22' in 'Dim DROPDOWNPART_ADDITIONAL_WIDTH' to equal whatever extra space they want 
    '  for the dropdown part (Or specify a total width with a different variable)

    Private mintUndroppedHeight As Integer
    Private mintUndroppedWidth As Integer
    Private mblnIsDropped As Boolean = False

    '^^This won't drop (Or if it drops, won't show it's dropdownpart) if it's height or width exceeds (The container's) height or width
    Private mintMinSelectorWidth As Integer = 90
    Private mintMaxSelectorWidth As Integer = 120
    Private mpanelanchor As AnchorStyles

    Private mclrOrigBackColor As Color
    Private mclrOrigTextColor As Color
    Private mclrHoverColor As Color

    Private Const DROPDOWNPART_HEIGHT As Integer = 150
    Private Const DROPDOWNLIST_ROWHEIGHT As Integer = 30

    ''' <summary>
    ''' Overwritten on every drop, so this initial value is never used to size the list.
    ''' </summary>
    Private mintDROPDOWNPART_ADDITIONAL_WIDTH As Integer = 50
    Private mintDroppedAddedWidth As Integer

    Private mstrSelectedText As String

#End Region

#Region " GET CONTAINER DIMENSIONS "
    ''' <summary>
    ''' Returns the height of the outermost ancestor, not the direct parent. With no parent it is
    ''' this control's own height.
    ''' </summary>
    Private Function GetContainerHeight() As Double
        Dim dblHeight As Double = Me.Height

        Dim objParent As Control
        objParent = Me.Parent
        Do While (objParent IsNot Nothing)
            dblHeight = objParent.Height
            objParent = objParent.Parent
        Loop

        Return dblHeight
    End Function

    Private Function GetContainerWidth() As Double
        Dim dblWidth As Double = Me.Width

        Dim objParent As Control
        objParent = Me.Parent
        Do While (objParent IsNot Nothing)
            dblWidth = objParent.Width
            objParent = objParent.Parent
        Loop

        Return dblWidth
    End Function

    ''' <summary>
    ''' Adds Top for this control and every ancestor except the outermost one.
    ''' </summary>
    Private Function GetTopRelativeToContainer() As Double
        Dim dblTop As Double = Me.Top

        Dim objParent As Control
        objParent = Me.Parent
        Do While (objParent IsNot Nothing AndAlso objParent.Parent IsNot Nothing)
            dblTop += objParent.Top
            'Continue on a value might be lost but we don't ever use the previous value to calculate
            objParent = objParent.Parent
        Loop

        Return dblTop
    End Function
#End Region

#Region " DROPDOWN AND LIST ADDING "
    ''' <summary>
    ''' One 30 px row per item, plus one for the header, minus 2. For example, 4 items with a header
    ''' give 30 * 5 - 2 = 148. The result is capped at the space from the summed Top down to the
    ''' container's height.
    ''' </summary>
    Private Function GetDropDownPartHeight() As Integer
        Dim dblHeight As Double = 0

        Dim intDropDownPartHeight As Integer

        'Get the height of the dropdownpart
        If DisableListHeader = False Then
            intDropDownPartHeight = (DROPDOWNLIST_ROWHEIGHT * (mlstItems.Count + 1)) - 2
        Else
            intDropDownPartHeight = (DROPDOWNLIST_ROWHEIGHT * mlstItems.Count) - 2
        End If

        Dim dblAvailableHeight As Double = GetContainerHeight() - GetTopRelativeToContainer()

        'If the minimum height(To display the entire dropdownpart) is greater than the the available height then only the available height 
        '  else the minimum height.
        If intDropDownPartHeight > dblAvailableHeight Then
            dblHeight = dblAvailableHeight
        Else
            dblHeight = intDropDownPartHeight
        End If

        Return CInt(dblHeight)
    End Function

    ''' <summary>
    ''' The selected panel is anchored Top|Right before resizing, so it keeps its size and position
    ''' while the control grows.
    ''' </summary>
    Private Sub DropDown()

        If Me.mblnIsDropped = False Then

            If mbUseCustomWidth = False Then
                'Get the width of the dropdownpart
                Me.mintDROPDOWNPART_ADDITIONAL_WIDTH = GetContainerWidth() - Me.Width - 100
            Else
                mintDROPDOWNPART_ADDITIONAL_WIDTH = 60
                'This can be anything they want
            End If

            'Store the width that was added to the dropped down dropdownpart so it can be returned back once it is closed.
            Me.mintDroppedAddedWidth = Me.mintDROPDOWNPART_ADDITIONAL_WIDTH

            'Get the original dimensions before dropping
            Me.mintUndroppedHeight = Me.Height
            Me.mintUndroppedWidth = Me.Width

            ' Saved so UnDropDown can restore the original anchoring.
            Me.mpanelanchor = Me.pnlSelected.Anchor

            'Change the selected panel's anchor
            Me.pnlSelected.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)

            'Drop down the dropdownpart to the maximum depth, the ItemSelector will automatically adjust to fit the available depth.
            Me.Height = Me.Height + GetDropDownPartHeight()

            'Drop the dropdownpart to the maximum width
            Me.Width = Me.Width + Me.mintDROPDOWNPART_ADDITIONAL_WIDTH

            'Move left to accomodate for the visible width (Since the dropdown part goes 20 pixel more than the selector on both sides and the 
            '  scrollbar of the dropdownpart is wider than the itemselector.
            Me.Left = Me.Left - Me.mintDROPDOWNPART_ADDITIONAL_WIDTH

            Me.Refresh()

            'Now add the dropdown stuff 

            Me.mpnlDropDownContainer = New MetroStylePanel
            Me.mlbxItems = New MetroStyleList
            Me.mlblListHeaderText = New Label
            Me.mpnlListHeaderSeparator = New Panel

            AddHandler Me.mpnlDropDownContainer.MouseLeave, AddressOf Me_MouseLeave
            AddHandler Me.mlbxItems.MouseLeave, AddressOf Me_MouseLeave
            AddHandler Me.mlblListHeaderText.MouseLeave, AddressOf Me_MouseLeave
            AddHandler Me.mpnlListHeaderSeparator.MouseLeave, AddressOf Me_MouseLeave

            'Set width
            Me.mpnlDropDownContainer.Width = Me.Width 'It should have the same width as the drop down panel

            'Set location (Just glue it to the main panel / control 'Me')
            Me.mpnlDropDownContainer.Top = Me.mintUndroppedHeight - 1

            'Set height 
            Me.mpnlDropDownContainer.Height = GetDropDownPartHeight()

            'Set border color
            Me.mpnlDropDownContainer.BorderColor = Me.pnlSelected.BorderColor

            'Header Text
            If Me.DisableListHeader = False Then
                'Set font
                Me.mlblListHeaderText.Font = New Font("Segoe UI", 9, FontStyle.Regular)

                'Set text color
                Me.mlblListHeaderText.ForeColor = Color.Gray

                'Set Text
                If String.IsNullOrEmpty(ListHeaderText) = True Then
                    Me.mlblListHeaderText.Text = "Select an item"
                Else
                    Me.mlblListHeaderText.Text = ListHeaderText
                End If

                Me.mlblListHeaderText.Top = 6
                Me.mlblListHeaderText.Left = 2
                Me.mlblListHeaderText.AutoSize = True

                'Add to dropdowncontainer
                Me.mpnlDropDownContainer.Controls.Add(Me.mlblListHeaderText)


                Me.mpnlListHeaderSeparator.BackColor = Me.pnlSelected.BorderColor
                Me.mpnlListHeaderSeparator.Height = 1
                Me.mpnlListHeaderSeparator.Left = 0
                Me.mpnlListHeaderSeparator.Width = Me.mpnlDropDownContainer.Width
                ' The separator sits right under the 30 px header row, so the items start at 31.
                Me.mpnlListHeaderSeparator.Top = DROPDOWNLIST_ROWHEIGHT
                Me.mpnlDropDownContainer.Controls.Add(Me.mpnlListHeaderSeparator)

                Me.mlbxItems.Top = 31
                'END HEADER TEXT
            Else
                Me.mlbxItems.Top = 1
            End If

            Me.mlbxItems.Height = Me.mpnlDropDownContainer.Height - Me.mlbxItems.Top

            'Set width
            Me.mlbxItems.Width = Me.Width + 22

            'Set location (Just glue it to the main panel / control 'Me')
            Me.mlbxItems.Left = 0

            'Set Properties
            Me.mlbxItems.RowMouseHoverColor = Me.mclrHoverColor
            Me.mlbxItems.BorderColor = Me.pnlSelected.BorderColor
            Me.mlbxItems.NoBorder = True
            Me.mlbxItems.RowBorderColor = Me.pnlSelected.BorderColor
            Me.mlbxItems.ScrollBarColor = Me.pnlSelected.BorderColor
            ' This colour is only captured on the label's MouseEnter. Until the label has been
            ' hovered once it is an empty colour.
            Me.mlbxItems.RowTextColor = Me.mclrOrigTextColor
            Me.mlbxItems.GridLines = False
            Me.mlbxItems.RowHeight = DROPDOWNLIST_ROWHEIGHT

            'Set text
            For Each strItem As String In Me.Items
                'If the string doesn't fit inside 

                If Me.GetDisplayTextWidth(strItem) > Me.Width Then
                    'Then generate the abbreviation value.

                    Dim strAbbreviation As String
                    ' Items wider than the expanded control get a shortened display string. Only
                    ' the prefix that fits is kept before the dots.
                    Dim intLastTrimmed As Integer = 0

                    Dim intDotsWidth As Integer = GetDisplayTextWidth("...")

                    Dim intMaxWidth As Integer = Me.Width - intDotsWidth

                    For intItem = 0 To strItem.Length - 1 Step 1
                        If GetDisplayTextWidth(strItem.Substring(0, intItem + 1)) > intMaxWidth Then
                            'The last value of intItem that didn't cause this if condition to be true will be the index of the last character
                            'that did not cause it ot be true.
                            Exit For
                        Else
                            intLastTrimmed = intItem
                        End If
                    Next

                    strAbbreviation = strItem.Substring(0, intLastTrimmed + 1) & "..."

                    mlbxItems.AddRow2(strItem, strAbbreviation, Guid.NewGuid.ToString, "", False)

                Else
                    'Then add the abbreviation is same as the item value
                    mlbxItems.AddRow(strItem, Guid.NewGuid.ToString, "", False)
                End If

            Next

            Me.mpnlDropDownContainer.Controls.Add(Me.mlbxItems)


            Me.Controls.Add(Me.mpnlDropDownContainer)

            ' Attached only after the rows are filled, so filling the list cannot trigger a
            ' selection.
            AddHandler mlbxItems.ItemSelected, AddressOf Me.mlbxItems_ItemSelected
            Me.mlbxItems.Focus()

            'Set the currently dropped down flag to true
            mblnIsDropped = True
        End If

    End Sub

    Private Sub mlbxItems_ItemSelected(s As Object, eargs As EventArgs)
        ' Throws if the sender is not a MetroStyleListItem. The item's Value becomes SelectedText.
        Me.SelectItem(CType(s, Global.ValmeVex.ExcelFunctions.MetroStyleListItem).Value)
    End Sub

    ''' <summary>
    ''' Measured with the label's font. Null or empty returns 0 without creating a Graphics object.
    ''' </summary>
    Private Function GetDisplayTextWidth(ByVal displayText As String) As Integer
        Dim intReturnWidth As Integer

        If String.IsNullOrEmpty(displayText) = False Then


            Using graphicsobject As Graphics = Me.lblSelectedText.CreateGraphics
                Dim sizePartFullyCut = New SizeF

                sizePartFullyCut = graphicsobject.MeasureString(displayText, Me.lblSelectedText.Font)
                intReturnWidth = CInt(sizePartFullyCut.Width)

            End Using

        Else
            intReturnWidth = 0

        End If
        Return intReturnWidth
    End Function

    Private Sub RefreshDisplaySelectedText()

        If String.IsNullOrEmpty(Me.SelectedText) = False Then

            Dim strAbbreviation As String

            ' The test is strict, so text measuring exactly the maximum width is shortened too.
            If Me.GetDisplayTextWidth(Me.SelectedText) < Me.mintMaxSelectorWidth Then
                'Then just display it.
                Me.lblSelectedText.Text = Me.SelectedText
            Else
                'Then generate the abbreviation value.

                Dim intLastTrimmed As Integer = 0

                Dim intDotsWidth As Integer = GetDisplayTextWidth("...")

                ' The dots' width is reserved first. For example, if "..." measures 15 px, the
                ' prefix must fit in 120 - 15 = 105 px.
                Dim intMaxWidth As Integer = Me.mintMaxSelectorWidth - intDotsWidth

                For intItem = 0 To Me.SelectedText.Length - 1 Step 1
                    If GetDisplayTextWidth(Me.SelectedText.Substring(0, intItem + 1)) > intMaxWidth Then
                        'The last value of intItem that didn't cause this if condition to be true will be the index of the last character
                        'that did not cause it ot be true.
                        Exit For
                    Else
                        intLastTrimmed = intItem
                    End If
                Next

                strAbbreviation = Me.SelectedText.Substring(0, intLastTrimmed + 1) & "..."
                Me.lblSelectedText.Text = strAbbreviation

            End If

        Else
            Me.lblSelectedText.Text = ""

        End If

    End Sub

    ''' <summary>
    ''' The setter already closes the list, and the flag turns the second UnDropDown into a no-op.
    ''' The event is raised after the list is closed. The final refresh shows whatever handlers left
    ''' in SelectedText.
    ''' </summary>
    Private Function SelectItem(ByVal text As String)
        Me.SelectedText = text
        Me.UnDropDown()

        RaiseEvent SelectionChanged(Me, Nothing)

        Me.RefreshDisplaySelectedText()

        Return Nothing
    End Function

    ''' <summary>
    ''' Called from outside. It closes the list when the mouse is outside the control's screen
    ''' rectangle, with the right and bottom edges pulled in by 3 px. Points on the edge count as
    ''' outside.
    ''' </summary>
    Friend Sub HandleMaybeClickAway()
        If mblnIsDropped = True Then
            'Get the location point of the top left corner of this control:
            Dim pointlocation As Point = Me.PointToScreen(New Point(0, 0))
            Dim mouseposition As Point = MousePosition

            If mouseposition.X <= pointlocation.X OrElse mouseposition.X >= (pointlocation.X + Me.Width - 3) Then
                UnDropDown()
            Else
                If mouseposition.Y <= pointlocation.Y OrElse mouseposition.Y >= (pointlocation.Y + Me.Height - 3) Then
                    UnDropDown()
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Guarded by the flag, so repeated calls do nothing.
    ''' </summary>
    Private Sub UnDropDown()
        'Remove the dropdownpart from the panel
        If mblnIsDropped = True Then
            Me.Controls.Remove(Me.mpnlDropDownContainer)

            ' Released after the current event has finished, since the list may still be raising it.
            Dim pnlContainer As MetroStylePanel = Me.mpnlDropDownContainer
            Dim lblHeader As Label = Me.mlblListHeaderText
            Dim pnlSeparator As Panel = Me.mpnlListHeaderSeparator
            Dim fntHeader As Font = If(lblHeader.Parent IsNot Nothing, lblHeader.Font, Nothing)
            Me.BeginInvoke(New MethodInvoker(Sub()
                                                 lblHeader.Dispose()
                                                 pnlSeparator.Dispose()
                                                 pnlContainer.Dispose()
                                                 If fntHeader IsNot Nothing Then fntHeader.Dispose()
                                             End Sub))

            'Now set the width and height of the panel
            Me.Height = Me.mintUndroppedHeight
            Me.Width = Me.mintUndroppedWidth

            'Reset the position
            Me.Left = Me.Left + Me.mintDroppedAddedWidth

            Me.pnlSelected.Anchor = mpanelanchor

            'Set the currently dropped down flag to false
            mblnIsDropped = False
        End If

    End Sub

#End Region

#Region " ENABLE DISABLE DROPDOWN "
    Private Sub pnlSelected_Click(sender As Object, e As EventArgs) Handles pnlSelected.Click
        If mblnIsDropped = False Then
            DropDown()
        Else
            UnDropDown()
        End If
    End Sub

    Private Sub lblSelectedText_Click(sender As Object, e As EventArgs) Handles lblSelectedText.Click
        If mblnIsDropped = False Then
            DropDown()
        Else
            UnDropDown()
        End If
    End Sub

    ''' <summary>
    ''' Colours are captured again on every enter, so TextColor or background changes made while the
    ''' mouse is away are restored on leave.
    ''' </summary>
    Private Sub lblSelectedText_MouseEnter(sender As Object, e As EventArgs) Handles lblSelectedText.MouseEnter
        mclrOrigBackColor = lblSelectedText.BackColor
        mclrOrigTextColor = lblSelectedText.ForeColor

        pnlSelected.BackColor = mclrHoverColor
        lblSelectedText.BackColor = mclrHoverColor
        lblSelectedText.ForeColor = Color.White
    End Sub

    Private Sub lblSelectedText_MouseLeave(sender As Object, e As EventArgs) Handles lblSelectedText.MouseLeave
        pnlSelected.BackColor = mclrOrigBackColor
        lblSelectedText.BackColor = mclrOrigBackColor
        lblSelectedText.ForeColor = mclrOrigTextColor
    End Sub

#End Region

    ''' <summary>
    ''' Clicking the enlarged control outside its child controls closes the list.
    ''' </summary>
    Private Sub MetroStyleDropDownPicker_Click(sender As Object, e As EventArgs) Handles Me.Click
        UnDropDown()
    End Sub

    Public Sub RefreshForItems()
        'If all the items are short, then display the control with minimum width
        'No item exeeds the minimum width
        '^Then minimize width
        '^This will only execute when the text is changeing (Default list) - (Changing other properties like borders won't trigger this)

        Dim bAnItemWasLonger As Boolean = False
        Dim intPrevWidth As Integer = Me.Width
        For Each strItem As String In Me.Items
            If Me.GetDisplayTextWidth(strItem) > Me.mintMinSelectorWidth Then
                bAnItemWasLonger = True
                Exit For
            End If
        Next
        Dim intNewWidth As Integer
        If bAnItemWasLonger = True Then
            intNewWidth = Me.mintMaxSelectorWidth
        Else
            intNewWidth = Me.mintMinSelectorWidth
        End If

        ' For example, going from 113 to 120 px moves Left by -7, so the right edge stays put. An
        ' empty list gives the minimum width.
        Me.Width = intNewWidth
        Me.Left = Me.Left + (intPrevWidth - intNewWidth)

    End Sub

    Public Sub RefreshForResize()
        'Whenever width changes the extra width just need to be dynamic (Lets assume not more than 3/4 times )
        Me.mintDROPDOWNPART_ADDITIONAL_WIDTH = GetContainerWidth() - Me.Width - 20


    End Sub

End Class
