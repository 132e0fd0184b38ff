' Builds a visual join designer for an ODBC data source. SetJoinSource puts one ucJoinableEntity
' control per base table on pnlHolder, and each control's BeginJoin/FinishJoin pair creates an
' inner CJoin between two field list items. Each CJoin owns two small marker labels and draws a
' connecting line straight onto the panel surface. Because those lines are not kept by the panel,
' DrawJoins clears and redraws every join after moves, scrolling, menu closing and parent-form
' focus. Right-clicking a marker builds a context menu from the join's action table, and
' PersistJoinString/DePersist turn the join collection into delimited text and back.
Imports System.Data.Odbc

Public Class ucJoiner
    ''' <summary>
    ''' Item type for the join-type ToolStripComboBox, bound through DisplayMember "DisplayText" and
    ''' ValueMember "Value".
    ''' </summary>
    Public Class JoinDropDownItem
        Public DisplayText As String
        Public Value As Long

    End Class

    Public Enum enumJoinEntityType
        eTable = 1

    End Enum

    ''' <summary>
    ''' One join between a field item in one entity control and a field item in another; it keeps
    ''' the two list items, their owning entity controls, the join type and a direction flag, and it
    ''' renders itself as two marker labels plus a line on the shared panel.
    ''' </summary>
    Private Class CJoin

        ''' <summary>
        ''' Shared counter, so IDs are unique across all CJoin instances and start at 1; the outer
        ''' control uses the ID string as the collection key.
        ''' </summary>
        Private Class CJoinIDGenerator
            Private Shared mintNextID As Integer = 0
            Public Shared Function GetNextID()
                mintNextID = mintNextID + 1
                Return mintNextID
            End Function
        End Class

        Friend Enum enumJoinType
            eInner = 1
            eOuter = 2
            eFullOuter = 3
            eCross = 4
        End Enum

        ''' <summary>
        ''' Raised only for right mouse button releases on either marker label; the outer control
        ''' answers it by showing the join's context menu.
        ''' </summary>
        Friend Delegate Sub JoinClickedEventHandler(ByVal objMySelf As CJoin, ByVal lblClicked As Label, ByVal e As MouseEventArgs)
        Friend Event JoinClicked As JoinClickedEventHandler
        Private mintID As Integer
        Private mpnl As Panel
        Private mitmJoinFrom As ListViewItem
        Private mitmJoinTo As ListViewItem
        Private mlblLinkLeft As Label = Nothing
        Private mlblLinkRight As Label = Nothing
        Private mblnLeftToRight As Boolean = True
        Private mpLeftLocation As Point
        Private mpRightLocation As Point
        Private meJoinType As enumJoinType
        Private mctlLeftEntityControl As ucJoinableEntity
        Private mctlRightEntityControl As ucJoinableEntity

        ''' <summary>
        ''' Constructor used when the user drags between fields; the entity controls are taken from
        ''' the parents of the items' ListViews, so each item must belong to a ListView hosted
        ''' directly in a ucJoinableEntity.
        ''' </summary>
        Public Sub New(pnl As Panel, itmJoinFrom As ListViewItem, itmJoinTo As ListViewItem, eJoinType As enumJoinType)
            MyBase.New()

            mintID = CJoinIDGenerator.GetNextID()
            mpnl = pnl
            mitmJoinFrom = itmJoinFrom
            mitmJoinTo = itmJoinTo
            ' Get the User Controls that represent the underlying entities within a DB model

            mctlLeftEntityControl = CType(mitmJoinFrom.ListView.Parent, ucJoinableEntity)
            mctlRightEntityControl = CType(mitmJoinTo.ListView.Parent, ucJoinableEntity)
            meJoinType = eJoinType

            ' Drawing at once creates the marker labels, so Remove and later Draw calls can rely
            ' on them existing.
            Me.Draw()

        End Sub

        ''' <summary>
        ''' Linear search of the panel's controls; returns the first entity control with a matching
        ''' EntityName, or Nothing when there is none.
        ''' </summary>
        Private Function FindEntityControlByName(ByVal strEntityName As String) As ucJoinableEntity
            Dim ctlEntity As Control
            Dim ctlJoinEntity As ucJoinableEntity


            For Each ctlEntity In mpnl.Controls

                If (TypeOf (ctlEntity) Is ucJoinableEntity) Then
                    ctlJoinEntity = CType(ctlEntity, ucJoinableEntity)
                    If ctlJoinEntity.EntityName = strEntityName Then
                        Return ctlJoinEntity
                    End If
                End If
            Next

            Return Nothing
        End Function
        ''' <summary>
        ''' Constructor used when reloading persisted joins: both entity controls are looked up by
        ''' name, then the field items by field name, so those controls must already be on the
        ''' panel.
        ''' </summary>
        Public Sub New(pnl As Panel, strEntityFrom As String, strEntityFromField As String, strEntityTo As String, strEntityToField As String, ejointype As enumJoinType)
            MyBase.New()

            mintID = CJoinIDGenerator.GetNextID()
            mpnl = pnl
            meJoinType = ejointype
            ' Get the User Controls that represent the underlying entities within a DB model
            mctlLeftEntityControl = FindEntityControlByName(strEntityFrom)
            mctlRightEntityControl = FindEntityControlByName(strEntityTo)
            ' A table name with no matching control leaves the entity control Nothing, and this
            ' call then throws.
            mitmJoinFrom = mctlLeftEntityControl.GetEntityFieldListViewItem(strEntityFromField)
            mitmJoinTo = mctlRightEntityControl.GetEntityFieldListViewItem(strEntityToField)

            Me.Draw()

        End Sub

        ''' <summary>
        ''' Only flips the flag; the caller redraws to update the markers and any persisted
        ''' left/right order.
        ''' </summary>
        Public Sub TogglePolarity()
            mblnLeftToRight = Not mblnLeftToRight
        End Sub

        Public ReadOnly Property ID() As Object
            Get
                Return mintID
            End Get
        End Property

        ''' <summary>
        ''' The four table and field properties return the from or the to side depending on
        ''' polarity, so persisted rows list the sides in the order the user chose.
        ''' </summary>
        Public ReadOnly Property LeftTable() As String
            Get
                If mblnLeftToRight Then
                    Return mctlLeftEntityControl.EntityName
                Else
                    Return mctlRightEntityControl.EntityName
                End If
            End Get
        End Property

        Public ReadOnly Property RightTable() As String
            Get
                If mblnLeftToRight Then
                    Return mctlRightEntityControl.EntityName
                Else
                    Return mctlLeftEntityControl.EntityName
                End If
            End Get
        End Property

        Public ReadOnly Property LeftField() As String
            Get
                If mblnLeftToRight Then
                    Return mitmJoinFrom.Text
                Else
                    Return mitmJoinTo.Text
                End If
            End Get
        End Property

        Public ReadOnly Property RightField() As String
            Get
                If mblnLeftToRight Then
                    Return mitmJoinTo.Text
                Else
                    Return mitmJoinFrom.Text
                End If
            End Get
        End Property

        Public ReadOnly Property LeftLocation() As Point
            Get
                If mblnLeftToRight Then
                    Return mctlLeftEntityControl.Location
                Else
                    Return mctlRightEntityControl.Location
                End If
            End Get
        End Property

        Public ReadOnly Property RightLocation() As Point
            Get
                If mblnLeftToRight Then
                    Return mctlRightEntityControl.Location
                Else
                    Return mctlLeftEntityControl.Location
                End If
            End Get
        End Property

        ''' <summary>
        ''' Heights always come from the from and to controls as constructed, whatever the polarity.
        ''' </summary>
        Public ReadOnly Property LeftHeight() As Integer
            Get
                Return mctlLeftEntityControl.Height
            End Get
        End Property

        Public ReadOnly Property RightHeight() As Integer
            Get
                Return mctlRightEntityControl.Height
            End Get
        End Property

        Public Property JoinType() As enumJoinType
            Get
                Return meJoinType
            End Get
            Set(value As enumJoinType)
                meJoinType = value
            End Set
        End Property

        ''' <summary>
        ''' The line is painted through a temporary Graphics from CreateGraphics, so it disappears
        ''' on the next repaint or panel clear; the outer control calls Draw again through DrawJoins
        ''' for that reason.
        ''' </summary>
        Public Sub Draw()
            Dim grfx As Graphics
            Dim pFromScreen As Point
            Dim pToScreen As Point
            Dim pFromClient As Point
            Dim pToClient As Point

            ' The from-point takes the right edge of the source list and the target point the left
            ' edge of the destination list, each at its item's vertical offset, converted to
            ' screen and then to panel client coordinates.
            grfx = mpnl.CreateGraphics
            pFromScreen = New Point(mitmJoinFrom.ListView.Location.X + mitmJoinFrom.ListView.Width, mitmJoinFrom.ListView.Location.Y + mitmJoinFrom.Position.Y)
            pFromScreen = mitmJoinFrom.ListView.PointToScreen(pFromScreen)
            pToScreen = New Point(mitmJoinTo.ListView.Location.X, mitmJoinTo.ListView.Location.Y + mitmJoinTo.Position.Y)
            pToScreen = mitmJoinTo.ListView.PointToScreen(pToScreen)
            pFromClient = mpnl.PointToClient(pFromScreen)

            ' Clamps each Y to the vertical extent of its entity control, so an item scrolled out
            ' of view pins its marker to that control's top or bottom edge.
            If pFromClient.Y < mitmJoinFrom.ListView.Parent.Location.Y Then pFromClient.Y = mitmJoinFrom.ListView.Parent.Location.Y
            If pFromClient.Y > mitmJoinFrom.ListView.Parent.Location.Y + mitmJoinFrom.ListView.Parent.Height Then pFromClient.Y = mitmJoinFrom.ListView.Parent.Location.Y + mitmJoinFrom.ListView.Parent.Height
            pToClient = mpnl.PointToClient(pToScreen)
            If pToClient.Y < mitmJoinTo.ListView.Parent.Location.Y Then pToClient.Y = mitmJoinTo.ListView.Parent.Location.Y
            If pToClient.Y > mitmJoinTo.ListView.Parent.Location.Y + mitmJoinTo.ListView.Parent.Height Then pToClient.Y = mitmJoinTo.ListView.Parent.Location.Y + mitmJoinTo.ListView.Parent.Height

            ' The labels are created once, on the first Draw; later calls only move them and reset
            ' their text.
            If mlblLinkRight Is Nothing Then
                Dim lblLeft As Label = New Label
                Dim lblRight = New Label
                lblLeft.Height = mitmJoinFrom.GetBounds(ItemBoundsPortion.ItemOnly).Height
                lblLeft.Width = 10
                lblLeft.BackColor = Color.Gray
                mlblLinkLeft = lblLeft
                lblRight.Height = mitmJoinTo.GetBounds(ItemBoundsPortion.ItemOnly).Height
                lblRight.Width = 10
                lblRight.BackColor = Color.Gray
                mlblLinkRight = lblRight
                mpnl.Controls.Add(lblLeft)
                mpnl.Controls.Add(lblRight)
                AddHandler mlblLinkLeft.MouseUp, AddressOf JoinClick
                AddHandler mlblLinkRight.MouseUp, AddressOf JoinClick
            End If

            ' Marker text by type: inner puts the same marker on both ends; outer puts ">" on the
            ' right when left-to-right, or "<" on the left when reversed; full outer puts "*" on
            ' both. eCross matches no branch and leaves the text as it was.
            If Me.JoinType = enumJoinType.eInner Then
                mlblLinkLeft.Text = Chr(164)
            ElseIf Me.JoinType = enumJoinType.eOuter And mblnLeftToRight Then
                mlblLinkLeft.Text = Chr(164)
            ElseIf Me.JoinType = enumJoinType.eOuter And Not mblnLeftToRight Then
                mlblLinkLeft.Text = "<"
            ElseIf Me.JoinType = enumJoinType.eFullOuter Then
                mlblLinkLeft.Text = "*"
            End If
            If Me.JoinType = enumJoinType.eInner Then
                mlblLinkRight.Text = Chr(164)
            ElseIf Me.JoinType = enumJoinType.eOuter And mblnLeftToRight Then
                mlblLinkRight.Text = ">"
            ElseIf Me.JoinType = enumJoinType.eOuter And Not mblnLeftToRight Then
                mlblLinkRight.Text = Chr(164)
            ElseIf Me.JoinType = enumJoinType.eFullOuter Then
                mlblLinkRight.Text = "*"
            End If

            ' When the source is to the right of the target, the ends swap sides: e.g. from X=300,
            ' to X=100, list widths 150 gives from X=140 and to X=260, so the line runs between
            ' the facing edges.
            If pFromClient.X > pToClient.X Then
                pFromClient.X = pFromClient.X - (mitmJoinFrom.ListView.Width + 10)
                pToClient.X = pToClient.X + (mitmJoinTo.ListView.Width + 10)
            End If


            ' The right label sits 10 pixels left of the target point, matching the label width,
            ' so it ends against the target list.
            mlblLinkLeft.Location = pFromClient
            mlblLinkRight.Location = New Point(pToClient.X - 10, pToClient.Y)

            ' The line runs from the inner edge of the left label to 10 pixels before the target
            ' point, at the vertical middle of each label.
            grfx.DrawLine(New Pen(Color.Red), pFromClient.X + mlblLinkLeft.Width, pFromClient.Y + (mlblLinkLeft.Height \ 2), pToClient.X - mlblLinkLeft.Width, pToClient.Y + (mlblLinkRight.Height \ 2))

        End Sub


        ''' <summary>
        ''' Wired to MouseUp on both labels; the sender is always one of those labels, which is why
        ''' the cast to Label holds.
        ''' </summary>
        Private Sub JoinClick(sender As Object, e As MouseEventArgs)

            If e.Button = Windows.Forms.MouseButtons.Right Then
                RaiseEvent JoinClicked(Me, CType(sender, Label), e)
            End If


        End Sub

        ''' <summary>
        ''' Returns a 3-by-N object array, with one column per menu entry: row 0 is the caption, row
        ''' 1 the action key tested in JoinMnuClick, and row 2 an optional sub-array. An inner join
        ''' gives 3 columns; outer and full outer give 4 because of Reverse Polarity.
        ''' </summary>
        Public Function GetMenuActions() As Array
            Dim arrActions(,) As Object
            ' The first column holds the join caption with an empty action, so clicking it only
            ' redraws.
            ReDim arrActions(2, 1)
            arrActions(0, 0) = mitmJoinFrom.Text & " JOIN " & mitmJoinTo.Text
            arrActions(1, 0) = ""
            arrActions(0, 1) = "Remove Join"
            arrActions(1, 1) = "RemoveJoin"
            ' ReDim Preserve can only grow the last dimension, which is why entries are columns
            ' and not rows.
            If Me.JoinType = enumJoinType.eOuter Or Me.JoinType = enumJoinType.eFullOuter Then
                ReDim Preserve arrActions(2, UBound(arrActions, 2) + 1)
                arrActions(0, UBound(arrActions, 2)) = "Reverse Polarity"
                arrActions(1, UBound(arrActions, 2)) = "ReversePolarity"
            End If
            ' Set Join Type has an empty action of its own; its row 2 carries the choices that
            ' become the sub-menu and combo box.
            ReDim Preserve arrActions(2, UBound(arrActions, 2) + 1)
            arrActions(0, UBound(arrActions, 2)) = "Set Join Type"
            arrActions(1, UBound(arrActions, 2)) = ""
            Dim arrJoinAtribs(,) As String
            ' Same row layout as the main array, with the enum values stored as strings; JoinClick
            ' compares them via Convert.ToInt32, and JoinMnuClick assigns them back to JoinType.
            ReDim arrJoinAtribs(2, 2)
            arrJoinAtribs(0, 0) = "Inner Join"
            arrJoinAtribs(1, 0) = "SetJoinType"
            arrJoinAtribs(2, 0) = enumJoinType.eInner
            arrJoinAtribs(0, 1) = "Outer Join"
            arrJoinAtribs(1, 1) = "SetJoinType"
            arrJoinAtribs(2, 1) = enumJoinType.eOuter
            arrJoinAtribs(0, 2) = "Full Outer Join"
            arrJoinAtribs(1, 2) = "SetJoinType"
            arrJoinAtribs(2, 2) = enumJoinType.eFullOuter
            arrActions(2, UBound(arrActions, 2)) = arrJoinAtribs

            Return arrActions
        End Function

        ''' <summary>
        ''' Only hides the labels; taking the join out of the collection is left to the caller.
        ''' </summary>
        Public Sub Remove()
            mlblLinkLeft.Hide()
            mlblLinkRight.Hide()
        End Sub

        Public Function JoinData() As String
            Return mitmJoinFrom.Text & " JOIN " & mitmJoinTo.Text
        End Function

    End Class

    ''' <summary>
    ''' Separators for persisted joins: fields within a row use this multi-character marker, and
    ''' rows are separated by a newline.
    ''' </summary>
    Public Const PERSIST_FIELD_DELIMITER As String = ":<:>:"
    Public Const PERSIST_ROW_DELIMITER As String = vbNewLine
    Private mstrTblName As String
    Private mconn As System.Data.Odbc.OdbcConnection
    ''' <summary>
    ''' Pending drag state: BeginJoin stores the source item here and FinishJoin reads it, so the
    ''' two events must arrive in that order.
    ''' </summary>
    Private mitmJoinFrom As ListViewItem
    Private mitmJoinTo As ListViewItem
    ''' <summary>
    ''' Every live CJoin, keyed by its ID string; DrawJoins, PersistJoinString and removal all go
    ''' through this collection.
    ''' </summary>
    Private mclnJoins As New Collection
    Private mintNextJoinID As Integer
    Private mlngSQLStyle As Long
    Private mblnUseInvertedCommas As Boolean
    Friend mGraphics As Graphics
    Private mrectField As Rectangle


    Public Property UseInvertedCommas
        Get
            Return mblnUseInvertedCommas
        End Get
        Set(value)
            mblnUseInvertedCommas = False
        End Set
    End Property

    Public Property SQLStyle()
        Get
            Return mlngSQLStyle
        End Get
        Set(ByVal value)
            mlngSQLStyle = value
        End Set
    End Property
    '********************************************************************************
    '* Method:		FindEntityControlByName()
    '* Date:			20041221
    '********************************************************************************
    '* Description:	Finds Entity/table control within the involved entity region
    '*
    '* Returns:      ucJoinableEntity (table/entity control) by entity name if one exists
    '* Parameters:   strEntityName is string, name of entity/table to be looked up
    '*
    '* Amendments:	DATE        BY      REASON
    '*********************************************************************************
    Public Function FindEntityControlByName(strEntityName As String) As ucJoinableEntity

        ' Same first-match search as the one inside CJoin, here over pnlHolder; DePersist depends
        ' on it returning a control for every persisted table name.
        Dim ctlEntity As Control
        Dim ctlJoinEntity As ucJoinableEntity

        For Each ctlEntity In pnlHolder.Controls

            If (TypeOf (ctlEntity) Is ucJoinableEntity) Then
                ctlJoinEntity = CType(ctlEntity, ucJoinableEntity)
                If ctlJoinEntity.EntityName = strEntityName Then
                    Return ctlJoinEntity
                End If
            End If
        Next

        Return Nothing
    End Function


    ''' <summary>
    ''' Only records the name; no control is created here.
    ''' </summary>
    Public Sub AddJoinableEntity(ByVal strEntity As String)

        mstrTblName = strEntity

    End Sub

    ''' <summary>
    ''' Loads every base table of the ODBC source onto the panel. Each table's schema columns become
    ''' field names for a new ucJoinableEntity, and the control's move and join events are wired to
    ''' this control.
    ''' </summary>
    Public Sub SetJoinSource(strConnStr As String)

        Dim intSeed As Integer = 0
        Dim tblFields As DataTable

        Dim viewAllTables As DataView
        Dim tblAllTables As DataTable
        Dim drAllTables As IDataReader
        Dim strTblName As String
        Dim conn As OdbcConnection

        ' Get ALL ODBC DB collections, and data reader, using IDataReader Interface
        mGraphics = Me.pnlHolder.CreateGraphics

        ' The table list is read before the connection string is set on CDB, and the connection is
        ' fetched afterwards for the per-table schema reads.
        tblAllTables = CDB.GetODBCDatabaseTables(strConnStr)

        CDB.ODBCConnString = strConnStr

        conn = CDB.GetODBCConnection()

        ' Filter just on TABLES, ignoring VIEWS and INFORMATION SCHEMA tables
        viewAllTables = New DataView(tblAllTables)
        ' Keeps only rows whose TABLE_TYPE is exactly 'TABLE', so views and system tables get no
        ' entity control.
        viewAllTables.RowFilter = "TABLE_TYPE='TABLE'"
        tblAllTables = viewAllTables.ToTable()

        drAllTables = tblAllTables.CreateDataReader

        ' Loop through collections reader
        Dim astrFields() As String
        Dim intField As Integer
        Dim tblfield As DataColumn
        Dim ctlJoinableEntity As ucJoinableEntity
        Dim intY = 0

        ' Item(2) is the TABLE_NAME column of the standard ODBC tables schema.
        Do While (drAllTables.Read())
            intField = 1
            ' The array grows one slot ahead of each write, so n columns leave n+1 elements with
            ' the last one Nothing; a table with no columns gives a single Nothing element.
            ReDim astrFields(0)
            'Get meta data for all columns in table
            strTblName = drAllTables.Item(2)

            Dim t As New CDBTable(strTblName)
            tblFields = t.GetSchema(conn)
            For Each tblfield In tblFields.Columns
                ReDim Preserve astrFields(intField)
                astrFields(intField - 1) = tblfield.ColumnName

                intField = intField + 1

            Next

            ' Each column name of the DataTable from GetSchema becomes one field of the entity
            ' control.
            ctlJoinableEntity = New ucJoinableEntity(strTblName, astrFields)


            pnlHolder.Controls.Add(ctlJoinableEntity)
            ' Controls are laid out left to right along the top, each X advanced by the previous
            ' control's height.
            ctlJoinableEntity.Location = New Point(intY, 0)
            intSeed = intSeed + 40
            intY = intY + ctlJoinableEntity.Height


            ctlJoinableEntity.StartMe()

            ' A moved entity control triggers a full redraw so the lines follow their tables.
            AddHandler ctlJoinableEntity.Move, AddressOf JoinableEntityMove

            AddHandler ctlJoinableEntity.BeginJoin, AddressOf evBeginJoin
            AddHandler ctlJoinableEntity.FinishJoin, AddressOf evFinishJoin

        Loop

    End Sub

    Private Sub JoinableEntityMove(objctl As ucJoinableEntity)

        ' There has been a move occurred among some of the Entity (table) controls on the user canvas,
        ' Therefore the Joins (lines between attributes within tables) must be redrawn to reflect this.
        Me.DrawJoins()

    End Sub

    ''' <summary>
    ''' Clears only the painted surface, leaving the marker labels (child controls) in place, then
    ''' repaints every join in collection order.
    ''' </summary>
    Private Sub DrawJoins()
        pnlHolder.CreateGraphics.Clear(pnlHolder.BackColor)
        Dim clnJoin As CJoin
        For Each clnJoin In mclnJoins
            clnJoin.Draw()
        Next
    End Sub

    Private Sub evBeginJoin(itmFrom As ListViewItem)
        mitmJoinFrom = itmFrom
    End Sub

    ''' <summary>
    ''' Every drag creates an inner join; the type can be changed later from the context menu.
    ''' </summary>
    Private Sub evFinishJoin(itmTo As ListViewItem)

        mitmJoinTo = itmTo
        Dim objJoin As CJoin
        objJoin = New CJoin(pnlHolder, mitmJoinFrom, mitmJoinTo, CJoin.enumJoinType.eInner)
        AddHandler objJoin.JoinClicked, AddressOf JoinClick
        Me.AddJoin(objJoin)

    End Sub

    Private Sub AddJoin(objJoin As CJoin)
        ' Use a Collection object to hold references to all active JOins objects
        mclnJoins.Add(objJoin, objJoin.ID.ToString)
        ' Uses the ID string as key, so adding the same join twice throws; JoinMnuClick removes by
        ' the same key.
        AddHandler objJoin.JoinClicked, AddressOf JoinClick
    End Sub

    ''' <summary>
    ''' Packs the menu item's context into a 1-based Collection: item 1 the join, item 2 the action
    ''' key, item 3 the optional attribute, which JoinMnuClick reads back by those indices.
    ''' </summary>
    Private Function MakeMenuTag(ByVal objJoin As CJoin, ByVal strMnuAction As String, Optional ByVal objAttrib As Object = Nothing) As Collection

        Dim clnData As Collection
        clnData = New Collection
        clnData.Add(objJoin)
        clnData.Add(strMnuAction)
        clnData.Add(objAttrib)
        Return clnData

    End Function

    ''' <summary>
    ''' Rebuilds the context menu from scratch on every right-click: one item per action column, and
    ''' for a column that carries a sub-array, a join-type combo box added just before that item,
    ''' plus sub-items for each choice.
    ''' </summary>
    Private Sub JoinClick(objJoin As CJoin, lblClicked As Label, e As MouseEventArgs)

        Dim arr As Array = objJoin.GetMenuActions

        Dim intI As Integer

        ' Clearing first stops items from earlier clicks or joins from piling up.
        cmnuJoinPopUp.Items.Clear()
        Dim mnuItem As ToolStripMenuItem

        ' Loop through main menu actions to specify to UI which capabilities exist
        For intI = arr.GetLowerBound(1) To arr.GetUpperBound(1)
            ' Create a dynamic menu item
            mnuItem = New ToolStripMenuItem()

            ' Item Text
            mnuItem.Text = arr(0, intI)

            ' Top-level items get no attribute, so item 3 of their tag is Nothing.
            mnuItem.Tag = MakeMenuTag(objJoin, arr(1, intI))

            ' Set the click event handler
            AddHandler mnuItem.Click, AddressOf JoinMnuClick
            ' Check to see if a sub menu required, if there are join attributes to set 
            ' then create a sub menu item for each join attribute
            If TypeOf (arr(2, intI)) Is Array Then
                ' For each choice, the combo box gets a JoinDropDownItem, and the sub-menu gets an
                ' item tagged with SetJoinType and the value.
                Dim arrAttribs As Array
                Dim intJ As Integer
                Dim mnuSub As ToolStripMenuItem
                Dim cmbJoinType As ToolStripComboBox
                arrAttribs = CType(arr(2, intI), Array)
                cmbJoinType = New ToolStripComboBox()

                cmbJoinType.ComboBox.DisplayMember = "DisplayText"
                cmbJoinType.ComboBox.ValueMember = "Value"
                For intJ = 0 To arrAttribs.GetUpperBound(1)

                    ' Create a sub menu item
                    mnuSub = New ToolStripMenuItem()
                    Dim cboItem As New JoinDropDownItem()
                    ' Set the sub menu item's details
                    cboItem.DisplayText = arrAttribs(0, intJ)
                    cboItem.Value = arrAttribs(2, intJ)
                    cmbJoinType.Items.Add(cboItem)

                    ' The current join type is both ticked in the sub-menu and pre-selected in the
                    ' combo box; e.g. an outer join matches the "2" entry.
                    If CType(objJoin.JoinType, Integer) = Convert.ToInt32(arrAttribs(2, intJ)) Then
                        mnuSub.Checked = True
                        cmbJoinType.SelectedIndex = cmbJoinType.Items.Count - 1

                    End If
                    mnuSub.Text = arrAttribs(0, intJ)
                    mnuSub.Tag = MakeMenuTag(objJoin, arrAttribs(1, intJ), arrAttribs(2, intJ))
                    AddHandler mnuSub.Click, AddressOf JoinMnuClick
                    ' Add the sub menu item
                    mnuItem.DropDownItems.Add(mnuSub)

                Next intJ

                cmbJoinType.DropDownStyle = ComboBoxStyle.DropDownList
                AddHandler cmbJoinType.SelectedIndexChanged, AddressOf JoinMnuDropDownChanged
                ' The combo box is inserted before its main item, so it appears above Set Join
                ' Type in the menu.
                cmnuJoinPopUp.Items.Add(cmbJoinType)
            End If


            ' Add the main menu item
            cmnuJoinPopUp.Items.Add(mnuItem)

        Next intI
        ' The label's Location is in panel coordinates but is passed as relative to this control.
        cmnuJoinPopUp.Show(Me, lblClicked.Location)

    End Sub

    ''' <summary>
    ''' Only shows the chosen entry's text; selecting in the combo box does not change the join.
    ''' </summary>
    Private Sub JoinMnuDropDownChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        MessageBox.Show(CType(sender.ComboBox, ComboBox).SelectedItem.DisplayText)

    End Sub

    ''' <summary>
    ''' Common handler for every dynamic menu item: it reads the tag built by MakeMenuTag, applies
    ''' the action and always redraws.
    ''' </summary>
    Private Sub JoinMnuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim clnData As Collection
        Dim objJoin As CJoin
        Dim strAction As String

        clnData = sender.Tag
        objJoin = CType(clnData(1), CJoin)
        strAction = clnData(2)

        ' Removal hides the labels, then drops the join by its ID key, so it is no longer drawn or
        ' persisted.
        If strAction = "RemoveJoin" Then
            objJoin.Remove()
            mclnJoins.Remove(objJoin.ID.ToString)
            objJoin = Nothing
        End If
        If strAction = "ReversePolarity" Then
            objJoin.TogglePolarity()
        End If
        ' The tag's attribute is the string form of the enum value and is converted on assignment.
        If strAction = "SetJoinType" Then
            objJoin.JoinType = clnData(3)
        End If

        ' Redrawing runs for every action, including the empty ones, so markers and lines reflect
        ' the new state.
        Me.DrawJoins()
    End Sub


    Private Sub PopUpClick(ByVal sender As Object, ByVal e As System.EventArgs)
        MessageBox.Show(sender.Text)
    End Sub

    Private Sub pnlHolder_MouseMove(sender As Object, e As MouseEventArgs) Handles pnlHolder.MouseMove
        Label1.Text = e.X & ", " & e.Y

    End Sub

    ''' <summary>
    ''' Scrolling moves the child controls but not the painted lines, so everything is redrawn.
    ''' </summary>
    Private Sub pnlHolder_Scroll(sender As Object, e As ScrollEventArgs) Handles pnlHolder.Scroll

        DrawJoins()

    End Sub

    ''' <summary>
    ''' The menu may have covered painted lines; redrawing restores them.
    ''' </summary>
    Private Sub cmnuJoinPopUp_Closed(sender As Object, e As ToolStripDropDownClosedEventArgs) Handles cmnuJoinPopUp.Closed
        DrawJoins()
    End Sub

    Private Sub WhenParentFormFocused(ByVal sender As Object, ByVal e As System.EventArgs)
        DrawJoins()


    End Sub

    ''' <summary>
    ''' Properties are set after InitializeComponent so the designer-created controls exist first.
    ''' </summary>
    Public Sub New(lngSQLStyle As Long, blnUseInvertedCommas As Boolean)
        MyBase.New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        SQLStyle = lngSQLStyle
        UseInvertedCommas = blnUseInvertedCommas
    End Sub

    ''' <summary>
    ''' Needs a parent form at Load time; ParentForm is dereferenced directly.
    ''' </summary>
    Private Sub ctlJoiner_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Register an action to when control parent form is focused
        ' This action redraws the Joins to keep user canvas UI correct
        AddHandler ParentForm.GotFocus, AddressOf WhenParentFormFocused
    End Sub

    ''' <summary>
    ''' Creates a late-bound COM object by ProgID, then builds the persisted join string; neither
    ''' result is kept.
    ''' </summary>
    Private Sub cmdApply_Click(sender As Object, e As EventArgs) Handles cmdApply.Click
        Dim p As Object

        p = CreateObject("GALVALIO.CJoinTool")

        PersistJoinString()
    End Sub


    ''' <summary>
    ''' Writes one row per join: a 1-based sequence number, left table, left field, right table,
    ''' right field, left X, left Y, join type, right X, right Y, left height and right height, 12
    ''' fields in that order. An empty collection returns an empty string.
    ''' </summary>
    Public Function PersistJoinString() As String
        'We must ensure all tables are joined together
        'By associating joins

        'For instance table src and second have fields sr and 2

        'An indirect join is wehre say a third table has fields linking it to two or more tables thus joining indirectly to others

        'join table 3 linking to both src and second via (fields a and b for instsnce)
        Dim lngI As Long
        Dim strData As String = ""

        ' Walks the collection in insertion order, so row numbers follow the order the joins were
        ' added.
        For Each objJoinItem As CJoin In mclnJoins
            lngI += 1
            With objJoinItem
                strData += lngI & PERSIST_FIELD_DELIMITER & .LeftTable _
                 & PERSIST_FIELD_DELIMITER & .LeftField _
                   & PERSIST_FIELD_DELIMITER & .RightTable _
                   & PERSIST_FIELD_DELIMITER & .RightField _
                   & PERSIST_FIELD_DELIMITER & .LeftLocation.X _
                   & PERSIST_FIELD_DELIMITER & .LeftLocation.Y _
                     & PERSIST_FIELD_DELIMITER & .JoinType _
                   & PERSIST_FIELD_DELIMITER & .RightLocation.X _
                   & PERSIST_FIELD_DELIMITER & .RightLocation.Y _
                     & PERSIST_FIELD_DELIMITER & .LeftHeight _
                      & PERSIST_FIELD_DELIMITER & .RightHeight
            End With
            ' The row delimiter goes only between rows, so the string has no trailing newline.
            If lngI <> mclnJoins.Count Then
                strData += PERSIST_ROW_DELIMITER
            End If

        Next objJoinItem

        Return strData

    End Function

    ''' <summary>
    ''' Rebuilds joins from a string in the PersistJoinString layout: each row repositions and
    ''' resizes both table controls, then creates and registers a CJoin between the named fields.
    ''' The tables must already be on the panel, as after SetJoinSource.
    ''' </summary>
    Public Sub DePersist(PersistString As String)
        'De-Persists the Model String so that all joins in same location etc are taken care of
        'and persisted string is reloaded within this Join Tool

        Dim strFields() As String
        ' An empty string splits into one row with no fields, and the indexed reads below then
        ' throw.
        strFields = Split(PersistString, PERSIST_ROW_DELIMITER)
        Dim strData As Object
        Dim lngI1 As Long
        Dim strLeftTable, strRightTable, strLeftField, strRightField As String
        Dim lngLeftTableX, lngLeftTableY As Long, intJoinType As CJoin.enumJoinType
        Dim intLeftControlX, intLeftControlY As Object
        Dim lngLeftHeight, lngRightHeight As Long
        Dim ctlLeft As ucJoinableEntity, ctlRight As ucJoinableEntity
        Dim objJoin As CJoin

        Dim aJoinTables As ArrayList = GetJoinTables(PersistString)

        For Each aitem As String In aJoinTables

        Next aitem


        ' Field 0, the sequence number, is skipped; reads start at offset 1 and follow the
        ' persisted order exactly.
        For lngI1 = LBound(strFields) To UBound(strFields)

            strData = Split(strFields(lngI1), PERSIST_FIELD_DELIMITER)

            strLeftTable = CStr(strData(LBound(strData) + 1))
            strLeftField = CStr(strData(LBound(strData) + 2))
            strRightTable = CStr(strData(LBound(strData) + 3))
            strRightField = CStr(strData(LBound(strData) + 4))
            lngLeftTableX = CLng(strData(LBound(strData) + 5))
            lngLeftTableY = CLng(strData(LBound(strData) + 6))
            intJoinType = CInt(strData(LBound(strData) + 7))
            intLeftControlX = CType(strData(LBound(strData) + 8), Object)
            intLeftControlY = CType(strData(LBound(strData) + 9), Object)
            lngLeftHeight = CLng(strData(LBound(strData) + 10))
            lngRightHeight = CLng(strData(LBound(strData) + 11))

            ' Location and height are restored before the join is built, so Draw computes its
            ' points from the restored layout.
            ctlLeft = Me.FindEntityControlByName(strLeftTable)
            ctlLeft.Location = New Point(lngLeftTableX, lngLeftTableY)
            ctlLeft.Height = lngLeftHeight
            ctlRight = Me.FindEntityControlByName(strRightTable)
            ctlRight.Location = New Point(intLeftControlX, intLeftControlY)
            ctlRight.Height = lngRightHeight


            ' The join is built with the persisted left side as "from" and right side as "to".
            objJoin = New CJoin(pnlHolder, strLeftTable, strLeftField, strRightTable, strRightField, intJoinType)

            ' Toggles polarity when the persisted right X is greater than the left X; e.g. left X
            ' 50 and right X 300 toggles, while equal X values do not.
            If intLeftControlX > lngLeftTableX Then
                objJoin.TogglePolarity()

            End If
            Me.AddJoin(objJoin)

        Next lngI1

        ' One redraw after all rows covers every newly added join.
        DrawJoins()

    End Sub
    ''' <summary>
    ''' Collects each distinct table name from the left (offset 1) and right (offset 3) fields of
    ''' every row, in first-seen order.
    ''' </summary>
    Private Function GetJoinTables(ModelString As String) As ArrayList
        'Returns the distinct names of all tables used by the joins in the Model String
        Dim lngI1 As Long
        Dim strFields() As String
        Dim strFieldLeftTable, strFieldRightTable As String

        Dim aTables As New ArrayList

        strFields = Split(ModelString, PERSIST_ROW_DELIMITER)

        For lngI1 = LBound(strFields) To UBound(strFields)
            Dim strData() As String = Split(strFields(lngI1), PERSIST_FIELD_DELIMITER)

            strFieldLeftTable = CStr(strData(LBound(strData) + 1))
            strFieldRightTable = CStr(strData(LBound(strData) + 3))

            ' ArrayList.Contains compares the strings by value, so a table used in several joins
            ' appears once.
            If aTables.Contains(strFieldLeftTable) = False Then aTables.Add(strFieldLeftTable)
            If aTables.Contains(strFieldRightTable) = False Then aTables.Add(strFieldRightTable)
        Next lngI1

        Return aTables

    End Function


    Private Sub ToolStripComboBox1_Click(sender As Object, e As EventArgs) Handles ToolStripComboBox1.Click

    End Sub

    Private Sub cmdAddTable_Click(sender As Object, e As EventArgs) Handles cmdAddTable.Click

    End Sub
End Class
