''' <summary>
''' Modal chooser, shown in the WPF reportingTreeSelect view, that lets the user either create a new
''' item under a typed name or edit an existing one picked from a combo box. The constructor stores
''' the caption and the item names, and Load wires the view's events and fills the combo box from
''' those names. OK validates the chosen option, then hides the form with an OK result. Both buttons
''' hide the form instead of closing it, so the caller can still read CreateNew, NewTreeName and
''' SelectedTree afterwards. Picking an item in the list switches to the edit-existing option.
''' </summary>
Public Class frmTreeSelectWPF

    Public Enum eSupportedObjectTypes
        eTree = 1
        ePublishDirective = 2
    End Enum

    Private mblnOnlyAllowSelect As Boolean = False
    Private _SelectExistingCaption As String
    Private _existingItems() As String

    Private mstrObjectTypeName As String
    ''' <summary>
    ''' This default does not set mstrObjectTypeName; only assigning ObjectType or ObjectTypeName
    ''' gives the validation messages a type name.
    ''' </summary>
    Private meObjectType As eSupportedObjectTypes = eSupportedObjectTypes.eTree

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
        Set(ByVal Value As eSupportedObjectTypes)
            ' Maps the type to the name used in OK's messages; any other value keeps the previous
            ' name.
            meObjectType = Value
            If Value = eSupportedObjectTypes.eTree Then
                ObjectTypeName = "Reporting Tree"
            ElseIf Value = eSupportedObjectTypes.ePublishDirective Then
                ObjectTypeName = "Distribution Template"
            End If
        End Set
    End Property

    Public ReadOnly Property CreateNew() As Boolean
        Get
            CreateNew = reportingTreeSelect.radCreateNew.IsChecked
        End Get
    End Property

    Public ReadOnly Property SelectedTree() As String
        Get
            Dim oItem As System.Windows.Controls.ComboBoxItem
            ' Items are the ComboBoxItem objects added in Load, whose Content is the item name
            ' string; with no selection the result is an empty string.
            oItem = reportingTreeSelect.cboReportTrees.SelectedItem

            If oItem Is Nothing Then
                SelectedTree = ""
            Else
                SelectedTree = oItem.Content
            End If
        End Get
    End Property

    Public ReadOnly Property NewTreeName() As String
        Get
            NewTreeName = reportingTreeSelect.txtTreeName.Text
        End Get
    End Property

    ''' <summary>
    ''' An empty caption keeps the view's own caption for the edit-existing option; Nothing for
    ''' ExistingItems leaves the list empty.
    ''' </summary>
    Sub New(Optional ByVal SelectExistingCaption As String = "", _
            Optional ByVal ExistingItems() As String = Nothing)
        ' Call the standard sub New from the base class and 
        MyBase.New()


        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _SelectExistingCaption = SelectExistingCaption
        _existingItems = ExistingItems

    End Sub

    Private Sub frmTreeSelectWPF_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        reportingTreeSelect.UpdateLayout()
    End Sub

    Private Sub frmTreeSelectWPF_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpByTopicID(Me, "803")
    End Sub

    Private Sub frmTreeSelectWPF_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim oItem As System.Windows.Controls.ComboBoxItem
        Dim strItem As String

        AddHandler reportingTreeSelect.btnOK.Click, AddressOf btnOK_Click
        AddHandler reportingTreeSelect.btnCancel.Click, AddressOf btnCancel_Click

        AddHandler reportingTreeSelect.radCreateNew.Checked, AddressOf rad_Checked
        AddHandler reportingTreeSelect.radEditExisting.Checked, AddressOf rad_Checked

        AddHandler reportingTreeSelect.cboReportTrees.SelectionChanged, AddressOf cboReportTrees_SelectionChanged

        AddHandler reportingTreeSelect.txtTreeName.TextChanged, AddressOf txtTreeName_TextChanged

        ' Only a non-empty caption replaces the option text.
        If _SelectExistingCaption.Length > 0 Then
            reportingTreeSelect.radEditExisting.Content = _SelectExistingCaption
        End If

        Me.Text = GetResValue("CHOOSE_OPTION_FRMTREESELECTWPF", "Choose Option")
        ' Each name becomes a ComboBoxItem that uses the combo box's font family, with a small
        ' top-left padding.
        If _existingItems IsNot Nothing Then
            For Each strItem In _existingItems
                oItem = New System.Windows.Controls.ComboBoxItem()
                oItem.FontFamily = reportingTreeSelect.cboReportTrees.FontFamily

                oItem.Content = strItem
                oItem.Padding = New System.Windows.Thickness(2, 2, 0, 0)

                reportingTreeSelect.cboReportTrees.Items.Add(oItem)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The name is trimmed before the check, so a name of only spaces counts as empty and the
    ''' dialog stays open with a message.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'check to see that the user enters / selects a reporting tree. Both options cannot be false since it will
        '  not be possible to select both of them
        If reportingTreeSelect.radCreateNew.IsChecked And reportingTreeSelect.txtTreeName.Text.Trim().Length <= 0 Then
            MessageBox.Show(GetResValue("PLEASE_ENTER_NAME_FRMTREEWPF_BTNOK_CLICK", "Please enter a name for the ") & mstrObjectTypeName, GetResValue("ENTER_NAME1_FRMTREESELECTWPF_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf reportingTreeSelect.radEditExisting.IsChecked And reportingTreeSelect.cboReportTrees.SelectedItem Is Nothing Then
            MessageBox.Show(GetResValue("PLEASE_SELECT_FRMTREESELECTWPF_BTNOK_CLICK", "Please select a ") & mstrObjectTypeName, GetResValue("ENTER_NAME2_FRMTREESELECTWPF_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' Setting DialogResult and hiding the form ends the modal loop while the controls stay
            ' readable by the caller.
            DialogResult = Windows.Forms.DialogResult.OK
            Me.Hide()
        End If

    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Shared by both option buttons, so it runs whenever either one becomes checked.
    ''' </summary>
    Private Sub rad_Checked(ByVal sender As Object, ByVal e As System.EventArgs)
        'change the focus on the window
        If reportingTreeSelect.radCreateNew.IsChecked Then
            reportingTreeSelect.txtTreeName.Focus()
        End If

        ' Choosing the existing option selects the first item when none is selected, so SelectedTree
        ' is empty only when the list has no items.
        If reportingTreeSelect.radEditExisting.IsChecked Then
            If reportingTreeSelect.cboReportTrees.Items.Count > 0 Then
                If reportingTreeSelect.cboReportTrees.SelectedIndex < 0 Then reportingTreeSelect.cboReportTrees.SelectedIndex = 0
                reportingTreeSelect.cboReportTrees.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Selecting an item implies editing it; checking the option here fires rad_Checked, which
    ''' focuses the list.
    ''' </summary>
    Private Sub cboReportTrees_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Not reportingTreeSelect.radEditExisting.IsChecked Then
            reportingTreeSelect.radEditExisting.IsChecked = True
        End If
    End Sub

    Private Sub txtTreeName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

    End Sub


End Class
