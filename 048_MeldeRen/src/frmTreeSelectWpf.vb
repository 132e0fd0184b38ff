''' <summary>
''' A dialog that hosts a WPF chooser for either naming a new item or picking an existing one, where
''' ObjectType decides whether the item is a reporting tree or a distribution template. The caller
''' passes an optional caption for the edit-existing option and the existing names. Load fills the
''' combo box with those names and wires the WPF controls' events. OK checks that the chosen mode
''' has a name or a selection, sets DialogResult.OK and hides the dialog, and Cancel only hides it.
''' Either way the controls stay alive, so the caller reads CreateNew, SelectedTree and NewTreeName
''' afterwards. Picking from the list switches to edit-existing mode, and checking edit-existing
''' selects the first item when none is chosen.
''' </summary>
Public Class frmTreeSelectWPF
    Private mblnOnlyAllowSelect As Boolean = False
    Private _SelectExistingCaption As String
    Private _existingItems As String()

    Private mstrObjectTypeName As String
    Private meObjectType As eSupportedObjectTypes = eSupportedObjectTypes.eTree

    Public Enum eSupportedObjectTypes
        eTree = 1
        ePublishDirective = 2
    End Enum

    ''' <summary>
    ''' The text is appended to the validation messages in btnOK_Click.
    ''' </summary>
    Public Property ObjectTypeName() As String
        Get
            Return mstrObjectTypeName
        End Get
        Set(ByVal Value As String)
            mstrObjectTypeName = Value
        End Set
    End Property

    Public Property ObjectType() As eSupportedObjectTypes
        Get
            Return meObjectType
        End Get
        Set(ByVal value As eSupportedObjectTypes)
            meObjectType = value

            ' Setting ObjectType overwrites ObjectTypeName with localized default text, so a
            ' custom name must be assigned after ObjectType.
            Select Case value
                Case eSupportedObjectTypes.eTree
                    ObjectTypeName = GetResValue("EVDAVIAWIZARD_FRMSELECTTREE_REPORTINGTREE_DESCRIPTION", "Reporting Tree")

                Case eSupportedObjectTypes.ePublishDirective
                    ObjectTypeName = GetResValue("EVDAVIAWIZARD_FRMSELECTTREE_PUBLISHDIRECTIVE_DESCRIPTION", "Distribution Template")
            End Select
        End Set
    End Property

    Public ReadOnly Property CreateNew() As Boolean
        Get
            CreateNew = reportingTreeSelect.radCreateNew.IsChecked
        End Get
    End Property

    Public ReadOnly Property SelectedTree() As String
        Get
            Dim cbi As System.Windows.Controls.ComboBoxItem
            cbi = CType(reportingTreeSelect.cboReportTrees.SelectedItem, System.Windows.Controls.ComboBoxItem)

            ' The result is an empty string with no selection; otherwise it is the item's Content,
            ' which Load set to a string from ExistingItems.
            If IsNothing(cbi) Then
                SelectedTree = ""
            Else
                SelectedTree = cbi.Content
            End If

        End Get
    End Property

    Public ReadOnly Property NewTreeName() As String
        Get
            NewTreeName = reportingTreeSelect.txtTreeName.Text
        End Get
    End Property

    ''' <summary>
    ''' Both arguments are optional. Load treats a Nothing item list as empty and keeps the default
    ''' label for an empty caption.
    ''' </summary>
    Public Sub New(Optional ByVal SelectExistingCaption As String = "", Optional ByVal ExistingItems() As String = Nothing)
        MyBase.New()
        InitializeComponent()

        _SelectExistingCaption = SelectExistingCaption
        _existingItems = ExistingItems
    End Sub

    Private Sub frmTreeSelectWPF_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        reportingTreeSelect.UpdateLayout()
    End Sub

    Private Sub frmTreeSelectWPF_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        modCommon.ShowHelpFile()
    End Sub

    Private Sub frmTreeSelectWPF_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        AddHandler reportingTreeSelect.btnOK.Click, AddressOf btnOK_Click
        AddHandler reportingTreeSelect.btnCancel.Click, AddressOf btnCancel_Click
        AddHandler reportingTreeSelect.radCreateNew.Checked, AddressOf rad_Checked
        AddHandler reportingTreeSelect.radEditExisting.Checked, AddressOf rad_Checked
        AddHandler reportingTreeSelect.cboReportTrees.SelectionChanged, AddressOf cboReportTrees_SelectionChanged
        AddHandler reportingTreeSelect.txtTreeName.TextChanged, AddressOf txtTreeName_TextChanged

        ' Only a non-empty caption replaces the edit-existing radio label.
        If _SelectExistingCaption.Length > 0 Then
            reportingTreeSelect.radEditExisting.Content = _SelectExistingCaption
        End If

        Dim ExistingItems() As String
        ' A Nothing array becomes empty, so the loop below adds no items instead of failing.
        ExistingItems = If(_existingItems, New String() {})

        Me.Text = GetResValue("CHOOSE_OPTION_FRMTREESELECTWPF", "Choose Option")

        For Each str As String In ExistingItems
            ' Each name becomes a ComboBoxItem that uses the combo's font. SelectedTree later
            ' reads its Content back.
            Dim cbi As New System.Windows.Controls.ComboBoxItem
            cbi.FontFamily = reportingTreeSelect.cboReportTrees.FontFamily
            cbi.Content = str
            cbi.Padding = New System.Windows.Thickness(2, 2, 0, 0)
            reportingTreeSelect.cboReportTrees.Items.Add(cbi)
        Next

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Create-new needs a name that is non-blank after trimming, so "  " is rejected.
        ' Edit-existing needs a selected item. Either failure shows a message naming
        ' ObjectTypeName and leaves the dialog open.
        If reportingTreeSelect.radCreateNew.IsChecked AndAlso reportingTreeSelect.txtTreeName.Text.Trim.Length <= 0 Then
            MessageBox.Show(GetResValue("PLEASE_ENTER_NAME_FRMTREEWPF_BTNOK_CLICK", "Please enter a name for the ") & mstrObjectTypeName, GetResValue("ENTER_NAME1_FRMTREESELECTWPF_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub

        ElseIf reportingTreeSelect.radEditExisting.IsChecked AndAlso reportingTreeSelect.cboReportTrees.SelectedItem Is Nothing Then
            MessageBox.Show(GetResValue("PLEASE_SELECT_FRMTREESELECTWPF_BTNOK_CLICK", "Please select a ") & mstrObjectTypeName, GetResValue("ENTER_NAME2_FRMTREESELECTWPF_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Exit Sub
        End If
        ' The dialog hides rather than closes, so the WPF controls stay alive for the caller to
        ' read the result properties.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Hide()

    End Sub

    Private Sub rad_Checked(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Focus follows the checked option, moving to the name box or the list.
        If reportingTreeSelect.radCreateNew.IsChecked = True Then
            reportingTreeSelect.txtTreeName.Focus()
        End If
        If reportingTreeSelect.radEditExisting.IsChecked = True AndAlso
           reportingTreeSelect.cboReportTrees.Items.Count > 0 Then
            ' The first item is selected only when none is, so an earlier choice survives toggling
            ' between options.
            If reportingTreeSelect.cboReportTrees.SelectedIndex < 0 Then reportingTreeSelect.cboReportTrees.SelectedIndex = 0
            reportingTreeSelect.cboReportTrees.Focus()
        End If
    End Sub

    Private Sub cboReportTrees_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Choosing an item implies edit-existing mode. The guard avoids setting IsChecked when it
        ' is already True.
        If reportingTreeSelect.radEditExisting.IsChecked <> True Then
            reportingTreeSelect.radEditExisting.IsChecked = True
        End If
    End Sub

    Private Sub txtTreeName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub
End Class
