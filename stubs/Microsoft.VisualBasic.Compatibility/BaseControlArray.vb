' Stands in for Microsoft.VisualBasic.Compatibility.VB6.BaseControlArray of the VB6 compatibility
' library: a VB6 control array on Windows Forms. Elements are kept by index; Load makes a new
' element from the lowest one (same properties, hidden, on the same parent) and Unload removes it.
Namespace VB6

    Public MustInherit Class BaseControlArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly mItems As New SortedList(Of Short, Object)
        Private ReadOnly mIndexes As New Dictionary(Of Object, Short)

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            MyBase.New()
            If Container IsNot Nothing Then Container.Add(Me)
        End Sub

        Protected MustOverride Sub HookUpControlEvents(ByVal o As Object)
        Protected MustOverride Function GetControlInstanceType() As Type

        Protected Function BaseCanExtend(ByVal o As Object) As Boolean
            Return o IsNot Nothing
        End Function

        Protected Function BaseGetIndex(ByVal o As Object) As Short
            Dim Index As Short
            If o IsNot Nothing AndAlso mIndexes.TryGetValue(o, Index) Then Return Index
            Return -1
        End Function

        Protected Sub BaseSetIndex(ByVal o As Object, ByVal Index As Short, Optional ByVal IsDynamic As Boolean = False)
            If mIndexes.ContainsKey(o) Then
                mItems.Remove(mIndexes(o))
            Else
                HookUpControlEvents(o)
            End If
            mItems(Index) = o
            mIndexes(o) = Index
        End Sub

        Protected Function BaseShouldSerializeIndex(ByVal o As Object) As Boolean
            Return mIndexes.ContainsKey(o)
        End Function

        Protected Sub BaseResetIndex(ByVal o As Object)
            If mIndexes.ContainsKey(o) Then
                mItems.Remove(mIndexes(o))
                mIndexes.Remove(o)
            End If
        End Sub

        Protected Function BaseGetItem(ByVal Index As Short) As Object
            Dim o As Object = Nothing
            If Not mItems.TryGetValue(Index, o) Then
                Err.Raise(340, , "Control array element '" & Index & "' doesn't exist")
            End If
            Return o
        End Function

        ''' <summary>Number of loaded elements.</summary>
        Public Function Count() As Short
            Return CShort(mItems.Count)
        End Function

        Public Function LBound() As Short
            If mItems.Count = 0 Then Return 0
            Return mItems.Keys(0)
        End Function

        Public Function UBound() As Short
            If mItems.Count = 0 Then Return -1
            Return mItems.Keys(mItems.Count - 1)
        End Function

        Public Function GetEnumerator() As IEnumerator
            Return New List(Of Object)(mItems.Values).GetEnumerator()
        End Function

        ''' <summary>
        ''' Makes element Index as a copy of the lowest element: the properties set on it are copied,
        ''' the new element starts hidden and goes onto the same parent (a menu item right after the
        ''' last element of the array).
        ''' </summary>
        Public Sub Load(ByVal Index As Short)
            If mItems.ContainsKey(Index) Then
                Err.Raise(360, , "Object already loaded")
            End If
            If mItems.Count = 0 Then
                Err.Raise(340, , "Control array element '" & Index & "' doesn't exist")
            End If
            Dim Template As Object = mItems.Values(0)
            Dim NewItem As Object = Activator.CreateInstance(GetControlInstanceType())
            CopyProperties(Template, NewItem)

            If TypeOf NewItem Is Control Then
                Dim ctl As Control = DirectCast(NewItem, Control)
                Dim src As Control = DirectCast(Template, Control)
                ctl.Visible = False
                If src.Parent IsNot Nothing Then
                    src.Parent.Controls.Add(ctl)
                    ctl.BringToFront()
                End If
            ElseIf TypeOf NewItem Is ToolStripItem Then
                Dim itm As ToolStripItem = DirectCast(NewItem, ToolStripItem)
                Dim last As ToolStripItem = DirectCast(mItems.Values(mItems.Count - 1), ToolStripItem)
                itm.Visible = False
                Dim owner As ToolStripItemCollection = Nothing
                If TypeOf last.OwnerItem Is ToolStripDropDownItem Then
                    owner = DirectCast(last.OwnerItem, ToolStripDropDownItem).DropDownItems
                ElseIf last.Owner IsNot Nothing Then
                    owner = last.Owner.Items
                End If
                If owner IsNot Nothing Then owner.Insert(owner.IndexOf(last) + 1, itm)
            Else
                CallByName(NewItem, "Visible", CallType.Let, False)
            End If

            mItems(Index) = NewItem
            mIndexes(NewItem) = Index
            HookUpControlEvents(NewItem)
        End Sub

        ''' <summary>Removes a loaded element from its parent and from the array.</summary>
        Public Sub Unload(ByVal Index As Short)
            Dim o As Object = BaseGetItem(Index)
            mItems.Remove(Index)
            mIndexes.Remove(o)
            If TypeOf o Is Control Then
                Dim ctl As Control = DirectCast(o, Control)
                If ctl.Parent IsNot Nothing Then ctl.Parent.Controls.Remove(ctl)
                ctl.Dispose()
            ElseIf TypeOf o Is ToolStripItem Then
                DirectCast(o, ToolStripItem).Dispose()
            ElseIf TypeOf o Is IDisposable Then
                DirectCast(o, IDisposable).Dispose()
            End If
        End Sub

        Private Shared Sub CopyProperties(ByVal Source As Object, ByVal Target As Object)
            For Each p As PropertyDescriptor In TypeDescriptor.GetProperties(Source)
                Select Case p.Name
                    Case "Name", "Visible", "Parent", "Index", "Site", "Owner", "OwnerItem", "WindowTarget", "DropDown"
                        Continue For
                End Select
                If p.IsReadOnly OrElse Not p.IsBrowsable Then Continue For
                Try
                    If p.ShouldSerializeValue(Source) Then p.SetValue(Target, p.GetValue(Source))
                Catch ex As Exception
                    ' A property the new element refuses keeps its default.
                End Try
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
