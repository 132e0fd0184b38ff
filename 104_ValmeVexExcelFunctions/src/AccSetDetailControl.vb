' Supplies a DataGridView column cell whose editor is a panel holding a read-only text box and a
' browse button. When editing starts, the cell copies its stored string into the panel. While that
' cell is current, SetValue also pushes new values into the panel. A click on the button raises
' the panel's Browse event, which the cell re-raises as its own Browse event. A text change marks
' the editor changed and tells the grid the current cell is dirty, so the grid can commit the
' value back to the cell.
Imports System.Windows.Forms

Friend Class AccSetDetailCell

    Inherits DataGridViewTextBoxCell
    Public Event Browse As EventHandler
    Public Overrides Sub InitializeEditingControl( _
        ByVal rowIndex As Integer, _
        ByVal initialFormattedValue As [Object], _
        ByVal dataGridViewCellStyle As DataGridViewCellStyle)

        MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        ' The cast holds because EditType tells the grid to create an AccSetDetailControl as the
        ' editor.
        Dim ctlReportSet As AccSetDetailControl = _
            DirectCast(DataGridView.EditingControl, AccSetDetailControl)
        ' The grid can reuse one editor instance across edits, so the flag stops the Browse
        ' handler from being attached again on every edit.
        If ctlReportSet.BrowseHandlerSet = False Then
            AddHandler ctlReportSet.Browse, AddressOf HandleAccSetDetailControlBrowse
            ctlReportSet.BrowseHandlerSet = True
        End If
        ' An empty cell shows DefaultNewRowValue, which is an empty string, rather than Nothing.
        If Me.Value Is Nothing Then
            ctlReportSet.Value = CStr(Me.DefaultNewRowValue)
        Else
            ctlReportSet.Value = CStr(Me.Value)
        End If
    End Sub

    Friend Sub HandleAccSetDetailControlBrowse(ByVal sender As Object, ByVal e As EventArgs)
        ' Re-raises the editor's click with the cell as sender, so handlers attached to the cell
        ' see which cell was browsed.
        RaiseEvent Browse(Me, Nothing)
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            ' Return the type of the editing control that AccSetDetailCell uses.
            Return GetType(AccSetDetailControl)
        End Get
    End Property 
    Public Overrides ReadOnly Property ValueType() As Type
        Get
            ' Return the type of the value that AccSetDetailCell contains.
            Return GetType(String)
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return ""

        End Get
    End Property

    Protected Overrides Function SetValue( _
        ByVal rowIndex As Integer, _
        ByVal value As Object) As Boolean

        ' The empty Then branch means the editor is updated only when an editor exists and this
        ' cell is the grid's current cell. In every case the value is also stored through the base
        ' class.
        If Me.DataGridView Is Nothing OrElse _
            Me.DataGridView.EditingControl Is Nothing = True OrElse _
            Me.DataGridView.CurrentCellAddress.X <> Me.ColumnIndex OrElse _
            Me.DataGridView.CurrentCellAddress.Y <> rowIndex Then
        Else
            CType(Me.DataGridView.EditingControl, AccSetDetailControl).Value = CStr(value)
        End If
        Return MyBase.SetValue(rowIndex, value)
    End Function

End Class

''' <summary>
''' Editing control that the grid hosts for AccSetDetailCell. Text changes set the changed flag and
''' notify the grid through the grid reference it is given.
''' </summary>
Friend Class AccSetDetailControl
    Inherits Panel
    Implements IDataGridViewEditingControl

    Private dataGridViewControl As DataGridView
    Private valueIsChanged As Boolean = False
    Private rowIndexNum As Integer

    ''' <summary>
    ''' Set by AccSetDetailCell after it has attached its Browse handler to this control.
    ''' </summary>
    Private mblnBrowseHandlerSet As Boolean
    Private WithEvents mtxtText As TextBox
    Private mlblBrowse As Label
    Private WithEvents mbtnBrowse As Button
    Public Event Browse As EventHandler

    Public Sub New()
        Me.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        mtxtText = New TextBox
        mbtnBrowse = New Button
        Me.Controls.Add(mtxtText)
        Me.Controls.Add(mbtnBrowse)
        mtxtText.Top = 0
        mtxtText.Left = 0
        ' The text box leaves 20 pixels on the right for the button. With the default panel width
        ' of 200, the text box is 180 wide and the button sits at 180 with width 20. The anchors
        ' then keep this split when the grid resizes the panel.
        mtxtText.Width = Me.Width - 20
        mtxtText.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        mtxtText.BorderStyle = Windows.Forms.BorderStyle.FixedSingle
        ' Because the text box is read-only, the value changes only through the Value property,
        ' never by typing.
        mtxtText.ReadOnly = True
        mtxtText.Height = Me.Height
        mtxtText.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
        mbtnBrowse.Width = Me.Width - mtxtText.Width
        mbtnBrowse.Left = mtxtText.Width
        mbtnBrowse.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        mbtnBrowse.Image = My.Resources.IMG_GLACCOUNTSET_GLLINKITEM_BROWSE

        mtxtText.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right Or AnchorStyles.Bottom
    End Sub
    Public Property Value() As String
        Get
            Return mtxtText.Text
        End Get
        Set(ByVal Value As String)
            mtxtText.Text = Value
        End Set
    End Property

    Public Property BrowseHandlerSet() As Boolean
        Get
            Return mblnBrowseHandlerSet
        End Get
        Set(ByVal value As Boolean)
            mblnBrowseHandlerSet = value
        End Set
    End Property
    Public Property EditingControlFormattedValue() As [Object] _
        Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Value
        End Get
        Set(ByVal value As [Object])
            ' If CStr throws on a value it cannot convert, the editor falls back to an empty
            ' string.
            Try
                Me.Value = CStr(value)
            Catch
                Me.Value = ""
            End Try
        End Set
    End Property
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As [Object] _
        Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Value
    End Function
    Public Sub ApplyCellStyleToEditingControl( _
        ByVal dataGridViewCellStyle As DataGridViewCellStyle) _
        Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Me.Font = dataGridViewCellStyle.Font

    End Sub

    Public Property EditingControlRowIndex() As Integer _
        Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return rowIndexNum
        End Get
        Set(ByVal value As Integer)
            rowIndexNum = value

        End Set
    End Property
    Public Function EditingControlWantsInputKey( _
        ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean _
        Implements IDataGridViewEditingControl.EditingControlWantsInputKey

        ' Keys the grid wants to handle go to the grid, and the editor claims every other key.
        Return Not dataGridViewWantsInputKey
    End Function

    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) _
        Implements IDataGridViewEditingControl.PrepareEditingControlForEdit

        ' With read-only text there is nothing to select or reset before an edit.
        Return

    End Sub
    ' Implements the IDataGridViewEditingControl
    ' .RepositionEditingControlOnValueChange property.
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean _
        Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            ' The editor keeps its size and position when the value changes.
            Return False
        End Get
    End Property
    Public Property EditingControlDataGridView() As DataGridView _
        Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return dataGridViewControl
        End Get
        Set(ByVal Value As DataGridView)
            dataGridViewControl = Value
        End Set
    End Property

    Public Property EditingControlValueChanged() As Boolean _
        Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return valueIsChanged
        End Get

        Set(ByVal Value As Boolean)
            valueIsChanged = Value

        End Set
    End Property
    Public ReadOnly Property EditingPanelCursor() As Cursor _
        Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return MyBase.Cursor
        End Get
    End Property

    Friend Sub mtxtText_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mtxtText.TextChanged
        ' Assumes the grid has already set EditingControlDataGridView. Notifying it lets the grid
        ' commit the text through GetEditingControlFormattedValue.
        valueIsChanged = True
        Me.EditingControlDataGridView.NotifyCurrentCellDirty(True)
    End Sub

    Friend Sub mbtnClicked_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles mbtnBrowse.Click
        ' The cell's HandleAccSetDetailControlBrowse picks this up and raises it again.
        RaiseEvent Browse(Me, Nothing)

    End Sub
End Class
