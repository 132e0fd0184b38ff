' Builds an edit form at run time for whatever entity is assigned to DataEntity. ShowData lays out
' an ID row and one row per field property mapping, as a text box, a drop-down or a list view with
' Add/Edit buttons, depending on whether a foreign object exposer names that property. It then
' adds a list view per child exposer and Save/Cancel buttons. Editable controls carry their
' property name in Tag, so SaveButtonHandler can write values back through CallByName. DataEntity
' must be set before ShowData runs, and ShowData must run before any handler fires.
Option Explicit On
Imports System.Windows.Forms.Control
Imports FENVELIN

Public Class ucDataEntityEditor
    Inherits System.Windows.Forms.UserControl

#Region "Members"
    ''' <summary>
    ''' Entity being edited; ShowData and SaveButtonHandler both read it through DataEntity.
    ''' </summary>
    Private mobjDataEntity As CDataEntity
#End Region

#Region "Properties"
    Public Property DataEntity() As CDataEntity
        Get
            Return mobjDataEntity
        End Get
        Set(ByVal Value As CDataEntity)
            mobjDataEntity = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' intY is a vertical cursor that advances 30 pixels per plain row. For example, the ID row
    ''' sits at 10, the first field at 40 and the second at 70. Labels go at x=10 and editors at
    ''' x=200.
    ''' </summary>
    Public Function ShowData()
        Dim val
        Dim ctrlTmp As Control
        Dim intWidth As Integer = 100
        Dim intControlWidth As Integer = 200
        Dim intControlHeight As Integer = 30
        Dim bolExposer As Boolean

        Dim objFPM As Object
        Dim objFKE As Object
        Dim objChr As Object


        ' Clearing first lets ShowData be called again without stacking duplicate controls.
        ' AutoScroll lets long entities scroll inside the fixed 500x500 size set at the end.
        Controls.Clear()
        AutoScroll = True

        Dim intY As Integer = 10
        'Add ID Control
        ctrlTmp = New Label
        ctrlTmp.Text = "ID"
        ctrlTmp.Location = New Point(10, intY)
        ctrlTmp.Width = intWidth
        Me.Controls.Add(ctrlTmp)

        ' The ID box is disabled and gets no Tag, so Save skips it and the ID is never written
        ' back.
        ctrlTmp = New TextBox
        ctrlTmp.Text = DataEntity.ID
        ctrlTmp.Enabled = False
        ctrlTmp.Width = intControlWidth
        ctrlTmp.Location = New Point(200, intY)
        Me.Controls.Add(ctrlTmp)

        intY += intControlHeight

        For Each objFPM In DataEntity.FieldPropertyMappings
            ctrlTmp = New Label
            ctrlTmp.Text = objFPM.PropertyName
            ctrlTmp.Location = New Point(10, intY)
            ctrlTmp.Width = intWidth
            Me.Controls.Add(ctrlTmp)
            bolExposer = False
            ' Linear search that exits on the first exposer whose PropertyName matches. This
            ' leaves objFKE pointing at that exposer, which the branches below rely on.
            For Each objFKE In DataEntity.ForeignObjectExposers
                If objFKE.PropertyName = objFPM.PropertyName Then
                    bolExposer = True
                    Exit For
                End If
            Next
            If bolExposer Then
                ' The two ExposedAs checks are independent. An exposer with any other value yields
                ' only the label for this row.
                If objFKE.ExposedAs = GUIEditMethodEnum.ComboBox Then
                    Dim objCTRL As ComboBox = New ComboBox
                    val = CallByName(DataEntity, objFPM.PropertyName, CallType.Get)
                    ' When the exposed property is unset, the blank foreign instance stands in so
                    ' GetListOf still has an object to be called on.
                    Dim objChildParent As Object = CallByName(DataEntity, objFKE.ExposedProperty, CallType.Get)
                    If objChildParent Is Nothing Then objChildParent = objFKE.ForeignClassBlankInstance
                    Dim objColl As Collection = objChildParent.GetListOf

                    objCTRL.DropDownStyle = ComboBoxStyle.DropDownList
                    ' Reuses objChildParent as the loop variable. The item whose ID equals the
                    ' current property value becomes selected; if several match, the last one
                    ' wins. If none match, nothing is selected and Save leaves the property
                    ' unchanged.
                    For Each objChildParent In objColl
                        objCTRL.Items.Add(objChildParent)
                        objCTRL.DisplayMember = "Name"
                        ' ValueMember "ID" is what SaveButtonHandler reads back from the selected
                        ' item.
                        objCTRL.ValueMember = "ID"
                        If objChildParent.ID = val Then
                            objCTRL.SelectedItem = objCTRL.Items(objCTRL.Items.Count - 1)
                        End If
                    Next
                    ctrlTmp = objCTRL
                    ' The Tag holds the property name, which is how Save knows which property to
                    ' set from this combo box.
                    ctrlTmp.Tag = objFPM.PropertyName
                    ctrlTmp.Location = New Point(200, intY)
                    ctrlTmp.Width = intControlWidth
                    Me.Controls.Add(ctrlTmp)
                End If

                If objFKE.ExposedAs = GUIEditMethodEnum.ListView Then
                    Dim objCTRL As ListView = New ListView
                    val = CallByName(DataEntity, objFPM.PropertyName, CallType.Get)
                    Dim objChildParent As Object = CallByName(DataEntity, objFKE.ExposedProperty, CallType.Get)
                    If objChildParent Is Nothing Then objChildParent = objFKE.ForeignClassBlankInstance
                    Dim objColl As Collection = objChildParent.GetListOf
                    Dim objItem As ListViewItem
                    ' Columns are ID at 20 pixels, then each mapping of the foreign class at 50
                    ' pixels. Rows are filled in the same mapping order, so sub-items line up with
                    ' their columns.
                    objCTRL.Columns.Add("ID", 20, HorizontalAlignment.Left)
                    For Each objFPM2 In objChildParent.FieldPropertyMappings
                        objCTRL.Columns.Add(objFPM2.PropertyName, 50, HorizontalAlignment.Left)
                    Next

                    objCTRL.View = View.Details
                    objCTRL.FullRowSelect = True

                    For Each objChildParent In objColl
                        objItem = objCTRL.Items.Add(objChildParent.ID)
                        ' Each row keeps its object in Tag so the Edit button can open it.
                        objItem.Tag = objChildParent
                        For Each objFPM2 In objChildParent.FieldPropertyMappings
                            objItem.SubItems.Add(CallByName(objChildParent, objFPM2.PropertyName, CallType.Get))
                        Next
                    Next
                    ' Tag holds the blank instance that ListViewAddHandler calls GetNewInstance
                    ' on. This list view has no property name, so Save does not touch it.
                    objCTRL.Tag = objFKE.ForeignClassBlankInstance
                    ctrlTmp = objCTRL
                    ctrlTmp.Location = New Point(200, intY)
                    ctrlTmp.Width = intControlWidth
                    ' The buttons go below the list view. With list height h, the buttons sit at
                    ' start+h+20, and the next row starts at start+h+50 after the step at the end
                    ' of the loop.
                    intY += ctrlTmp.Height
                    Me.Controls.Add(ctrlTmp)
                    intY += 20
                    ctrlTmp = New Button
                    ctrlTmp.Text = "Add"
                    ctrlTmp.Tag = objCTRL
                    ctrlTmp.Location = New Point(200, intY)
                    AddHandler ctrlTmp.Click, AddressOf ListViewAddHandler
                    Me.Controls.Add(ctrlTmp)
                    ctrlTmp = New Button
                    ctrlTmp.Text = "Edit"
                    ctrlTmp.Tag = objCTRL
                    ctrlTmp.Location = New Point(300, intY)
                    AddHandler ctrlTmp.Click, AddressOf ListViewEditHandler
                    Me.Controls.Add(ctrlTmp)
                End If

            Else
                val = CallByName(DataEntity, objFPM.PropertyName, CallType.Get)

                ctrlTmp = New TextBox
                ' The property value becomes the box text through implicit conversion. Tag then
                ' marks the box for write-back on Save.
                ctrlTmp.Text = val
                ctrlTmp.Tag = objFPM.PropertyName
                ctrlTmp.Location = New Point(200, intY)
                ctrlTmp.Width = intControlWidth
                Me.Controls.Add(ctrlTmp)
            End If
            intY += intControlHeight
        Next

        ' Each child exposer of kind ChildListView gets a labelled list of the entity's child
        ' collection, laid out like the foreign list view above.
        For Each objChr In DataEntity.ChildrenExposers
            If objChr.ExposedAs = GUIEditMethodEnum.ChildListView Then
                Dim objCTRL As ListView = New ListView
                ctrlTmp = New Label
                ctrlTmp.Text = objChr.ChildPropertyName
                ctrlTmp.Location = New Point(10, intY)
                ctrlTmp.Width = intWidth
                Me.Controls.Add(ctrlTmp)

                ' The child property is read as a Collection of child objects.
                Dim objColl As Collection = CallByName(DataEntity, objChr.ChildPropertyName, CallType.Get)
                Dim objChildParent As Object = objChr.ChildClassBlankInstance
                Dim objItem As ListViewItem
                objCTRL.Columns.Add("ID", 20, HorizontalAlignment.Left)
                For Each objFPM2 In objChildParent.FieldPropertyMappings
                    objCTRL.Columns.Add(objFPM2.PropertyName, 50, HorizontalAlignment.Left)
                Next

                objCTRL.View = View.Details
                objCTRL.FullRowSelect = True

                For Each objChildParent In objColl
                    objItem = objCTRL.Items.Add(objChildParent.ID)
                    objItem.Tag = objChildParent
                    For Each objFPM2 In objChildParent.FieldPropertyMappings
                        objItem.SubItems.Add(CallByName(objChildParent, objFPM2.PropertyName, CallType.Get))
                    Next
                Next
                ' Tag holds the blank child instance, used by ListViewAddChildHandler to create
                ' new children.
                objCTRL.Tag = objChr.ChildClassBlankInstance
                ctrlTmp = objCTRL
                ctrlTmp.Location = New Point(200, intY)
                ctrlTmp.Width = intControlWidth
                intY += ctrlTmp.Height
                Me.Controls.Add(ctrlTmp)
                intY += 20
                ctrlTmp = New Button
                ctrlTmp.Text = "Add"
                ctrlTmp.Tag = objCTRL
                ctrlTmp.Location = New Point(200, intY)
                AddHandler ctrlTmp.Click, AddressOf ListViewAddChildHandler
                Me.Controls.Add(ctrlTmp)
                ctrlTmp = New Button
                ctrlTmp.Text = "Edit"
                ctrlTmp.Tag = objCTRL
                ctrlTmp.Location = New Point(300, intY)
                AddHandler ctrlTmp.Click, AddressOf ListViewEditChildHandler
                Me.Controls.Add(ctrlTmp)
                ' This loop has no shared row step, so it advances intY itself past the button
                ' row.
                intY += 30

            End If
        Next

        ' Save and Cancel share the final row below everything else.
        ctrlTmp = New Button
        ctrlTmp.Text = "Save"
        ctrlTmp.Location = New Point(10, intY)
        AddHandler ctrlTmp.Click, AddressOf SaveButtonHandler
        Me.Controls.Add(ctrlTmp)
        ctrlTmp = New Button
        ctrlTmp.Text = "Cancel"
        ctrlTmp.Location = New Point(100, intY)
        AddHandler ctrlTmp.Click, AddressOf CancelButtonHandler
        Me.Controls.Add(ctrlTmp)

        Width = 500
        Height = 500

    End Function

    Public Sub SaveButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' The buttons were added to Me.Controls, so the sender's parent is this editor and its
        ' controls are the ones built by ShowData.
        Dim ucdee As UserControl = sender.Parent
        Dim ctrl As Control
        For Each ctrl In ucdee.Controls
            If Not ctrl.Tag Is Nothing Then
                If TypeOf ctrl Is ComboBox Then
                    Dim drpTmp As ComboBox = ctrl
                    If Not drpTmp.SelectedItem Is Nothing Then
                        ' Writes the selected item's ID, read through ValueMember, into the
                        ' property named by the Tag.
                        CallByName(DataEntity, ctrl.Tag, CallType.Let, CallByName(drpTmp.SelectedItem, drpTmp.ValueMember, CallType.Get))
                    End If
                ElseIf TypeOf ctrl Is TextBox Then
                    CallByName(DataEntity, ctrl.Tag, CallType.Let, ctrl.Text)
                End If
            End If
        Next
        ' Without a master relation, the entity saves itself and the method returns before the
        ' form-closing steps. With one, the entity is handed to the master through AddChild and
        ' the form is closed.
        If DataEntity.MasterRelation Is Nothing Then
            DataEntity.Save()
            Return
        Else
            DataEntity.MasterRelation.AddChild(DataEntity)
        End If

        Dim frmSave As Form = FindForm()
        frmSave.Close()
        frmSave.Dispose()

    End Sub

    ''' <summary>
    ''' Closes the hosting form without copying any control values into DataEntity.
    ''' </summary>
    Public Sub CancelButtonHandler(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmCancel As Form = FindForm()
        frmCancel.Close()
        frmCancel.Dispose()
    End Sub

    Public Sub ListViewAddChildHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' sender.Tag is the child list view, and its Tag is the blank child instance. The new
        ' child is linked to this editor as its master before its own window opens.
        Dim objTmp = sender.Tag.Tag.GetNewInstance
        objTmp.SetMasterRelationShip(Me)
        objTmp.GetWindowGUI()
    End Sub

    Public Sub ListViewAddHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' Same chain as above: button, then list view, then blank foreign instance. The new
        ' instance opens its window without a master link.
        sender.Tag.Tag.GetNewInstance.GetWindowGUI()
    End Sub

    Public Sub ListViewEditHandler(ByVal sender As Object, ByVal e As EventArgs)
        ' With no row selected, clicking Edit does nothing. Otherwise the first selected row's
        ' object opens its own window.
        If CType(sender.Tag, ListView).SelectedItems.Count = 0 Then Return
        CType(sender.Tag, ListView).SelectedItems(0).Tag.GetWindowGUI()
    End Sub
    ''' <summary>
    ''' Same logic as ListViewEditHandler, wired to the child list views.
    ''' </summary>
    Public Sub ListViewEditChildHandler(ByVal sender As Object, ByVal e As EventArgs)
        If CType(sender.Tag, ListView).SelectedItems.Count = 0 Then Return
        CType(sender.Tag, ListView).SelectedItems(0).Tag.GetWindowGUI()
    End Sub

End Class
