' Builds a budget-parameter picker when the control loads. For each parameter in the current
' workbook's active budget configuration, it adds a label row and a multi-select drop-down row to
' a table layout, then fills the drop-down from that parameter's lookup. Each drop-down is stored
' in a dictionary keyed to its parameter. Later steps read that dictionary to rebind every list
' when visibility changes, to close open drop-downs, and to work out the preferred height.
' Drop-down size changes are re-raised as SecuritySizeChanged, so the host can read GoodViewHeight
' again.
Imports System.ComponentModel
Imports System.Windows.Forms
Imports Evdavia.NET.ReportingTrees.Engine
Imports ValmeVex.Data
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration

Public Class BudgetingSecurity

    Private GeneralHelpers As GeneralHelperFunctions = New GeneralHelperFunctions()
    Public Event SecuritySizeChanged As Action
    Public Event BackClicked As Action
    Private Event NotificationPush As Action(Of NotificationPush)
    Private _inputControlsConfig As Dictionary(Of DropDownListSelection, ConfigParameter) = New Dictionary(Of DropDownListSelection, ConfigParameter)
    Private _memStore As MemStore
    Private _helpers As GeneralHelperFunctions
    Private config As RDAConfiguration
    Private _labelheight As Integer
    Private _edited As Boolean = False

    Friend ReadOnly Property GoodViewHeight() As Integer
        Get
            Return CalculateGoodviewHeight()
        End Get
    End Property

    ''' <summary>
    ''' Each drop-down adds 170 px when open or 30 when closed, plus the summed label heights and a
    ''' fixed 300. For example, one open and one closed drop-down with labels totalling 46 px give
    ''' 170+30+46+300=546.
    ''' </summary>
    Private Function CalculateGoodviewHeight() As Integer
        Dim totalPxHeight As Integer = 0

        For Each key In _inputControlsConfig.Keys
            totalPxHeight += IIf(key.isOpen, 170, 30)
        Next

        Return totalPxHeight + _labelheight + 300
    End Function

    Private Sub loaded() Handles Me.Load
        _helpers = New GeneralHelperFunctions()

        ' In design mode it returns before reading the add-in's memstore, so config stays unset
        ' and no rows are built.
        If _helpers.isInDesignMode Then
            Return
        End If

        _memStore = ThisAddIn.CurrentWBMemStore
        config = _memStore.Config

        Initialise()
    End Sub

    Private Sub Initialise()
        ' One help row plus a label row and an input row per parameter, so 3 parameters give 7
        ' rows.
        Dim noOfRows As Integer = (config.ActiveBudgetParameters.Parameters.Count * 2) + 1
        Dim rowCounter As Integer = 0
        tblActiveBudgetControls.RowCount = noOfRows

        ' This only changes row styles that already exist; the styles added later by CreateLabel
        ' and CreateInput are new default RowStyle objects.
        For Each r As RowStyle In tblActiveBudgetControls.RowStyles
            r.SizeType = SizeType.AutoSize
        Next
        ' The help label takes row 0, so parameter rows start at index 1.
        rowCounter = SetHelpLabel(rowCounter)
        For row = 0 To config.ActiveBudgetParameters.Parameters.Count - 1

            Dim param = config.ActiveBudgetParameters.Parameters.ElementAt(row)
            rowCounter = CreateLabel(rowCounter, param)
            rowCounter = CreateInput(rowCounter, param)
        Next

        ' Pending messages are processed first so the new controls are laid out before the resize
        ' pass.
        Windows.Forms.Application.DoEvents()
        OnResize(EventArgs.Empty)
        AddHandler NotificationPush, AddressOf ThisAddIn.ShowNotification
    End Sub

    Private Sub UpdateSize()
        RaiseEvent SecuritySizeChanged()
    End Sub

    ''' <summary>
    ''' Like CreateLabel and CreateInput, this takes the next free row index and returns it plus
    ''' one.
    ''' </summary>
    Private Function SetHelpLabel(counter As Integer) As Integer

        GeneralHelpers.GetRealtext(Me.lblHelpText)
        GeneralHelpers.GetRealtext(lblAddBudget)

        counter = counter + 1


        Return counter
    End Function

    Private Function CreateInput(counter As Integer, param As ConfigParameter) As Integer
        Me.tblActiveBudgetControls.RowStyles.Add(New RowStyle())

        Dim ddlInput As DropDownListSelection = New DropDownListSelection()
        ddlInput.Font = New System.Drawing.Font("Segoe UI", 9.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        ddlInput.Margin = New Padding(0, 0, 0, 10)
        ddlInput.Dock = DockStyle.Fill
        ' The parameter's data column names the control. The control itself is the dictionary key
        ' that pairs it with its parameter.
        ddlInput.Name = param.DataColumn
        ddlInput.DataColumn = param.DataColumn
        ddlInput.MultiSelections = True
        ddlInput.Dock = DockStyle.Fill
        ' Open and close size changes are bubbled up so the host can ask for the height again.
        AddHandler ddlInput.DropDownSizeChanged, AddressOf UpdateSize
        _inputControlsConfig.Add(ddlInput, param)

        BindList(ddlInput, param)

        tblActiveBudgetControls.Controls.Add(ddlInput, 0, counter)
        counter = counter + 1

        AddHandler ddlInput.SelectionTextChanged, AddressOf SelectionTextWasChanged

        Return counter
    End Function

    Private Sub SelectionTextWasChanged(sender As Object, e As EventArgs)
        ' Set on any change to the selection text; nothing in this class resets it.
        _edited = True
    End Sub

    Private Function CreateLabel(counter As Integer, param As ConfigParameter) As Integer
        Me.tblActiveBudgetControls.RowStyles.Add(New RowStyle())
        Dim lbl As New Label
        lbl.Font = New System.Drawing.Font("Segoe UI", 12.75!, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        lbl.Margin = New Padding(0, 10, 0, 0)
        lbl.Name = "lbl" + param.DisplayName
        lbl.Text = param.DisplayName
        lbl.Dock = DockStyle.Fill
        tblActiveBudgetControls.Controls.Add(lbl, 0, counter)
        ' Label heights add up here and feed CalculateGoodviewHeight.
        _labelheight += lbl.Height
        counter = counter + 1
        Return counter
    End Function

    Private Sub BindList(ByVal ddlInput As DropDownListSelection, ByVal param As ConfigParameter)

        ' The list is cleared first so that rebinding from RebindList does not duplicate items.
        ddlInput.ItemsToSelectFrom.Clear()
        Dim lookupConfig = New ParameterLookupDefinition(param.LookupDefinition)
        Dim lookup = New ParameterLookup(config.ActiveBudgetParameters, lookupConfig)

        Dim results = lookup.GetLookupData()

        ' If the lookup returns Nothing, the list stays empty and NoItemsAvailable is not called;
        ' only a result with zero rows calls it.
        If results IsNot Nothing Then

            If results.Rows.Count > 0 Then
                Dim items = New List(Of String)

                For Each row In results.Rows
                    ' Only the first value of each returned row becomes a selectable item.
                    ddlInput.ItemsToSelectFrom.Add(New SelectingObjects(row.Values(0)))
                Next

            Else
                ddlInput.NoItemsAvailable()
            End If
        End If
    End Sub

    Private Sub RebindList()

        For Each item In _inputControlsConfig
            BindList(item.Key, item.Value)
        Next
    End Sub

    Private Sub BudgetingSecurity_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged
        tblActiveBudgetControls.Width = Width
    End Sub

    Private Sub CloseAllOpenInputs()

        For Each input As KeyValuePair(Of DropDownListSelection, ConfigParameter) In _inputControlsConfig
            If input.Key.isOpen Then
                input.Key.ForceClose()
            End If
        Next
    End Sub

    Public Sub Back() Handles cmdBack.Click
    End Sub

    Private Sub lblAddBudget_Click(sender As Object, e As EventArgs) Handles lblAddBudget.Click
        HandleSave()
    End Sub

    Private Sub HandleSave()

    End Sub

    ''' <summary>
    ''' Runs on every visibility change, both shown and hidden, so each drop-down reloads its lookup
    ''' data.
    ''' </summary>
    Private Sub BudgetingSecurity_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        RebindList()
    End Sub

End Class
