' Stands in for the typed control arrays of Microsoft.VisualBasic.Compatibility.VB6 (the VB6
' compatibility library): each keeps its controls by index (BaseControlArray) and raises, for
' every element, the shared events the forms handle, with the element as sender; GetIndex gives
' the element's index.
Imports System.Windows.Forms

Namespace VB6

    <ProvideProperty("Index", GetType(Button))>
    Public Class ButtonArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is Button AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As Button) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As Button, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As Button) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As Button)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As Button
            Get
                Return CType(BaseGetItem(Index), Button)
            End Get
        End Property

        Public Event Click As EventHandler
        Public Event Enter As EventHandler
        Public Event Leave As EventHandler
        Public Event MouseUp As MouseEventHandler

        Private Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub

        Private Sub OnEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Enter(sender, e)
        End Sub

        Private Sub OnLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Leave(sender, e)
        End Sub

        Private Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            RaiseEvent MouseUp(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As Button = CType(o, Button)
            AddHandler ctl.Click, AddressOf OnClick
            AddHandler ctl.Enter, AddressOf OnEnter
            AddHandler ctl.Leave, AddressOf OnLeave
            AddHandler ctl.MouseUp, AddressOf OnMouseUp
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(Button)
        End Function

    End Class

    <ProvideProperty("Index", GetType(CheckBox))>
    Public Class CheckBoxArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is CheckBox AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As CheckBox) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As CheckBox, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As CheckBox) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As CheckBox)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As CheckBox
            Get
                Return CType(BaseGetItem(Index), CheckBox)
            End Get
        End Property

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(CheckBox)
        End Function

    End Class

    <ProvideProperty("Index", GetType(ComboBox))>
    Public Class ComboBoxArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is ComboBox AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As ComboBox) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As ComboBox, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As ComboBox) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As ComboBox)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As ComboBox
            Get
                Return CType(BaseGetItem(Index), ComboBox)
            End Get
        End Property

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(ComboBox)
        End Function

    End Class

    <ProvideProperty("Index", GetType(Label))>
    Public Class LabelArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is Label AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As Label) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As Label, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As Label) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As Label)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As Label
            Get
                Return CType(BaseGetItem(Index), Label)
            End Get
        End Property

        Public Event Click As EventHandler

        Private Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As Label = CType(o, Label)
            AddHandler ctl.Click, AddressOf OnClick
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(Label)
        End Function

    End Class

    <ProvideProperty("Index", GetType(ListBox))>
    Public Class ListBoxArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is ListBox AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As ListBox) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As ListBox, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As ListBox) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As ListBox)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As ListBox
            Get
                Return CType(BaseGetItem(Index), ListBox)
            End Get
        End Property

        Public Event MouseDown As MouseEventHandler

        Private Sub OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            RaiseEvent MouseDown(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As ListBox = CType(o, ListBox)
            AddHandler ctl.MouseDown, AddressOf OnMouseDown
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(ListBox)
        End Function

    End Class

    <ProvideProperty("Index", GetType(ListView))>
    Public Class ListViewArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is ListView AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As ListView) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As ListView, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As ListView) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As ListView)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As ListView
            Get
                Return CType(BaseGetItem(Index), ListView)
            End Get
        End Property

        Public Event ColumnClick As ColumnClickEventHandler
        Public Event DragDrop As DragEventHandler
        Public Event DragEnter As DragEventHandler
        Public Event Enter As EventHandler
        Public Event ItemSelectionChanged As ListViewItemSelectionChangedEventHandler
        Public Event KeyUp As KeyEventHandler
        Public Event Leave As EventHandler
        Public Event MouseDown As MouseEventHandler
        Public Event MouseMove As MouseEventHandler
        Public Event MouseUp As MouseEventHandler
        Public Event QueryContinueDrag As QueryContinueDragEventHandler

        Private Sub OnColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs)
            RaiseEvent ColumnClick(sender, e)
        End Sub

        Private Sub OnDragDrop(ByVal sender As Object, ByVal e As DragEventArgs)
            RaiseEvent DragDrop(sender, e)
        End Sub

        Private Sub OnDragEnter(ByVal sender As Object, ByVal e As DragEventArgs)
            RaiseEvent DragEnter(sender, e)
        End Sub

        Private Sub OnEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Enter(sender, e)
        End Sub

        Private Sub OnItemSelectionChanged(ByVal sender As Object, ByVal e As ListViewItemSelectionChangedEventArgs)
            RaiseEvent ItemSelectionChanged(sender, e)
        End Sub

        Private Sub OnKeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
            RaiseEvent KeyUp(sender, e)
        End Sub

        Private Sub OnLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Leave(sender, e)
        End Sub

        Private Sub OnMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
            RaiseEvent MouseDown(sender, e)
        End Sub

        Private Sub OnMouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
            RaiseEvent MouseMove(sender, e)
        End Sub

        Private Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            RaiseEvent MouseUp(sender, e)
        End Sub

        Private Sub OnQueryContinueDrag(ByVal sender As Object, ByVal e As QueryContinueDragEventArgs)
            RaiseEvent QueryContinueDrag(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As ListView = CType(o, ListView)
            AddHandler ctl.ColumnClick, AddressOf OnColumnClick
            AddHandler ctl.DragDrop, AddressOf OnDragDrop
            AddHandler ctl.DragEnter, AddressOf OnDragEnter
            AddHandler ctl.Enter, AddressOf OnEnter
            AddHandler ctl.ItemSelectionChanged, AddressOf OnItemSelectionChanged
            AddHandler ctl.KeyUp, AddressOf OnKeyUp
            AddHandler ctl.Leave, AddressOf OnLeave
            AddHandler ctl.MouseDown, AddressOf OnMouseDown
            AddHandler ctl.MouseMove, AddressOf OnMouseMove
            AddHandler ctl.MouseUp, AddressOf OnMouseUp
            AddHandler ctl.QueryContinueDrag, AddressOf OnQueryContinueDrag
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(ListView)
        End Function

    End Class

    <ProvideProperty("Index", GetType(Panel))>
    Public Class PanelArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is Panel AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As Panel) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As Panel, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As Panel) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As Panel)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As Panel
            Get
                Return CType(BaseGetItem(Index), Panel)
            End Get
        End Property

        Public Event Resize As EventHandler

        Private Sub OnResize(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Resize(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As Panel = CType(o, Panel)
            AddHandler ctl.Resize, AddressOf OnResize
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(Panel)
        End Function

    End Class

    <ProvideProperty("Index", GetType(PictureBox))>
    Public Class PictureBoxArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is PictureBox AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As PictureBox) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As PictureBox, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As PictureBox) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As PictureBox)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As PictureBox
            Get
                Return CType(BaseGetItem(Index), PictureBox)
            End Get
        End Property

        Public Event Click As EventHandler
        Public Event MouseUp As MouseEventHandler

        Private Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub

        Private Sub OnMouseUp(ByVal sender As Object, ByVal e As MouseEventArgs)
            RaiseEvent MouseUp(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As PictureBox = CType(o, PictureBox)
            AddHandler ctl.Click, AddressOf OnClick
            AddHandler ctl.MouseUp, AddressOf OnMouseUp
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(PictureBox)
        End Function

    End Class

    <ProvideProperty("Index", GetType(RadioButton))>
    Public Class RadioButtonArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is RadioButton AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As RadioButton) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As RadioButton, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As RadioButton) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As RadioButton)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As RadioButton
            Get
                Return CType(BaseGetItem(Index), RadioButton)
            End Get
        End Property

        Public Event CheckedChanged As EventHandler

        Private Sub OnCheckedChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CheckedChanged(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As RadioButton = CType(o, RadioButton)
            AddHandler ctl.CheckedChanged, AddressOf OnCheckedChanged
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(RadioButton)
        End Function

    End Class

    <ProvideProperty("Index", GetType(RichTextBox))>
    Public Class RichTextBoxArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is RichTextBox AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As RichTextBox) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As RichTextBox, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As RichTextBox) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As RichTextBox)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As RichTextBox
            Get
                Return CType(BaseGetItem(Index), RichTextBox)
            End Get
        End Property

        Public Event Enter As EventHandler
        Public Event Leave As EventHandler
        Public Event TextChanged As EventHandler

        Private Sub OnEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Enter(sender, e)
        End Sub

        Private Sub OnLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Leave(sender, e)
        End Sub

        Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent TextChanged(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As RichTextBox = CType(o, RichTextBox)
            AddHandler ctl.Enter, AddressOf OnEnter
            AddHandler ctl.Leave, AddressOf OnLeave
            AddHandler ctl.TextChanged, AddressOf OnTextChanged
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(RichTextBox)
        End Function

    End Class

    <ProvideProperty("Index", GetType(TextBox))>
    Public Class TextBoxArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is TextBox AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As TextBox) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As TextBox, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As TextBox) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As TextBox)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As TextBox
            Get
                Return CType(BaseGetItem(Index), TextBox)
            End Get
        End Property

        Public Event Enter As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event KeyPress As KeyPressEventHandler
        Public Event Leave As EventHandler
        Public Event TextChanged As EventHandler

        Private Sub OnEnter(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Enter(sender, e)
        End Sub

        Private Sub OnKeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            RaiseEvent KeyDown(sender, e)
        End Sub

        Private Sub OnKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
            RaiseEvent KeyPress(sender, e)
        End Sub

        Private Sub OnLeave(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Leave(sender, e)
        End Sub

        Private Sub OnTextChanged(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent TextChanged(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As TextBox = CType(o, TextBox)
            AddHandler ctl.Enter, AddressOf OnEnter
            AddHandler ctl.KeyDown, AddressOf OnKeyDown
            AddHandler ctl.KeyPress, AddressOf OnKeyPress
            AddHandler ctl.Leave, AddressOf OnLeave
            AddHandler ctl.TextChanged, AddressOf OnTextChanged
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(TextBox)
        End Function

    End Class

    <ProvideProperty("Index", GetType(ToolStripMenuItem))>
    Public Class ToolStripMenuItemArray
        Inherits BaseControlArray
        Implements IExtenderProvider

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Public Function CanExtend(ByVal Target As Object) As Boolean Implements IExtenderProvider.CanExtend
            Return TypeOf Target Is ToolStripMenuItem AndAlso BaseCanExtend(Target)
        End Function

        Public Function GetIndex(ByVal o As ToolStripMenuItem) As Short
            Return BaseGetIndex(o)
        End Function

        Public Sub SetIndex(ByVal o As ToolStripMenuItem, ByVal Index As Short)
            BaseSetIndex(o, Index)
        End Sub

        Public Function ShouldSerializeIndex(ByVal o As ToolStripMenuItem) As Boolean
            Return BaseShouldSerializeIndex(o)
        End Function

        Public Sub ResetIndex(ByVal o As ToolStripMenuItem)
            BaseResetIndex(o)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As ToolStripMenuItem
            Get
                Return CType(BaseGetItem(Index), ToolStripMenuItem)
            End Get
        End Property

        Public Event Click As EventHandler

        Private Sub OnClick(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent Click(sender, e)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim ctl As ToolStripMenuItem = CType(o, ToolStripMenuItem)
            AddHandler ctl.Click, AddressOf OnClick
        End Sub

        Protected Overrides Function GetControlInstanceType() As Type
            Return GetType(ToolStripMenuItem)
        End Function

    End Class

End Namespace
