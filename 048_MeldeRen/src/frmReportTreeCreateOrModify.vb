' Shows a dialog where the user either types a name for a new reporting tree or distribution
' template, or picks an existing one from a list read from disk. The caller constructs the form,
' sets ObjectType before the form loads and may set OnlyAllowSelect. Load then fills the list from
' the directory that ObjectType selects. OK checks the input for the chosen mode, and the caller
' afterwards reads CreateNew and then NewTreeName or SelectedTree. ObjectTypeName is set by the
' ObjectType setter and is appended to the validation messages.
Imports Evdavia.NET.ReportTreeInterfaces
Imports System.Windows.Forms

Public Class frmReportTreeCreateOrModify


    Public Enum eSupportedObjectTypes
        eTree = 1
        ePublishDirective = 2
    End Enum

    ''' <summary>
    ''' Backing value for OnlyAllowSelect, whose setter also changes which controls are visible.
    ''' </summary>
    Private mblnOnlyAllowSelect As Boolean = False
    ''' <summary>
    ''' Comes from the constructor; when it is non-empty, Load uses it in place of the localized
    ''' edit-existing label.
    ''' </summary>
    Private _SelectExistingCaption As String
    Private mstrObjectTypeName As String
    Public Property ObjectTypeName() As String
        Get
            Return mstrObjectTypeName
        End Get
        Set(ByVal value As String)
            mstrObjectTypeName = value
        End Set
    End Property

    ''' <summary>
    ''' The default is eTree, so Load lists reporting trees unless the caller assigns another type.
    ''' </summary>
    Private meObjectType As eSupportedObjectTypes = eSupportedObjectTypes.eTree

    Public Property ObjectType() As eSupportedObjectTypes
        Get
            Return meObjectType
        End Get

        Set(ByVal value As eSupportedObjectTypes)
            meObjectType = value

            ' Assigning ObjectType also refreshes the display name; a value other than these two
            ' cases leaves the previous name unchanged.
            Select Case value
                Case eSupportedObjectTypes.eTree
                    ObjectTypeName = modResource.GetResValue("EVDAVIAWIZARD_ADDEDIT_REPORTINGTREE_DESCRIPTION", "Reporting Tree")
                Case eSupportedObjectTypes.ePublishDirective
                    ObjectTypeName = modResource.GetResValue("EVDAVIAWIZARD_ADDEDIT_PUBLISHDIRECTIVE_DESCRIPTION", "Distribution Template")
            End Select
        End Set
    End Property

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Trimming before the length check means a name of only spaces, such as "   ", counts as
        ' empty, and the dialog stays open.
        If radCreateNew.Checked And txtTreeName.Text.Trim.Length <= 0 Then
            MessageBox.Show(modResource.GetResValue("ENTER_A_NAME_FRMREPORTTREECREATEORMODIFY_BTNOK_CLICK", "Please enter a name for the ") & mstrObjectTypeName, modResource.GetResValue("ENTER_NAME1_FRMREPORTTREECREATEORMODIFY_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf radEditExisting.Checked And cboReportTrees.SelectedItem Is Nothing Then
            MessageBox.Show(modResource.GetResValue("PLEASE_SELECT_FRMREPORTTREECREATEORMODIFY_BTNOK_CLICK", "Please select a ") & mstrObjectTypeName, modResource.GetResValue("ENTER_NAME2_FRMREPORTTREECREATEORMODIFY_BTNOK_CLICK", "Enter Name"), MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            ' This is the only place that sets OK; Hide rather than Close leaves the controls
            ' intact, so the caller can still read the result properties.
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' DialogResult is not assigned here, so the caller can tell Cancel apart from OK.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Callers branch on this to decide whether NewTreeName or SelectedTree holds the answer.
    ''' </summary>
    Public ReadOnly Property CreateNew() As Boolean
        Get
            Return radCreateNew.Checked
        End Get
    End Property

    ''' <summary>
    ''' This handler and the one for radCreateNew recompute visibility from both radio states, so
    ''' the textbox shows in create mode and the list shows in edit mode.
    ''' </summary>
    Private Sub radEditExisting_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radEditExisting.CheckedChanged
        cboReportTrees.Visible = radEditExisting.Checked
        txtTreeName.Visible = radCreateNew.Checked
    End Sub

    Private Sub frmReportTreeCreateOrModify_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        ShowHelpFile()
    End Sub

    Private Sub frmReportTreeCreateOrModify_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim strTree As String
        Dim strDirectory As String = Nothing
        Me.Text = modResource.GetResValue("EVDAVIAWIZARD_ADDEDIT_TREE_TITLE", "Choose option")
        radCreateNew.Text = modResource.GetResValue("EVDAVIAWIZARD_ADDEDIT_TREE_OPTION_NEWTREE", "Create New Report Tree")
        radEditExisting.Text = modResource.GetResValue("EVDAVIAWIZARD_ADDEDIT_TREE_OPTION_EDITTREE", "Edit Existing Report Tree")
        btnOK.Text = modResource.GetResValue("EVDAVIAWIZARD_ADDEDIT_TREE_OK", "OK")
        btnCancel.Text = modResource.GetResValue("EVDAVIAWIZARD_ADDEDIT_TREE_CANCEL", "Cancel")

        If _SelectExistingCaption.Length > 0 Then
            radEditExisting.Text = _SelectExistingCaption
        End If
        ' The directory depends on ObjectType, so the type must be set before Load runs.
        If ObjectType = eSupportedObjectTypes.eTree Then
            strDirectory = modReportingTrees.GetReportingTreesPath()
        ElseIf ObjectType = eSupportedObjectTypes.ePublishDirective Then
            strDirectory = modReportingTrees.GetPublishingDirectivePath()
        End If

        Dim oTreeDir As New ReportTreeManager(strDirectory)
        Dim astrTreeList() As String = oTreeDir.TreeList()
        For Each strTree In astrTreeList
            ' Every occurrence of the directory text is removed, so an entry "Trees\Sales" under
            ' directory "Trees\" is listed as "Sales"; items are appended without clearing the
            ' list first.
            cboReportTrees.Items.Add(strTree.Replace(strDirectory, ""))
        Next


    End Sub

    ''' <summary>
    ''' Returns the shortened text shown in the list; in edit mode, OK has already ensured that an
    ''' item is selected.
    ''' </summary>
    Public ReadOnly Property SelectedTree() As String
        Get
            Return cboReportTrees.SelectedItem.ToString
        End Get
    End Property

    ''' <summary>
    ''' Returns the raw text, which is not trimmed even though the OK check trims it.
    ''' </summary>
    Public ReadOnly Property NewTreeName() As String
        Get
            Return txtTreeName.Text
        End Get
    End Property

    Private Sub radCreateNew_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radCreateNew.CheckedChanged
        cboReportTrees.Visible = radEditExisting.Checked
        txtTreeName.Visible = radCreateNew.Checked
    End Sub

    Public Property OnlyAllowSelect() As Boolean
        Get
            Return mblnOnlyAllowSelect
        End Get
        Set(ByVal value As Boolean)
            ' When True, this forces edit-existing mode, so OK then always requires a pick from the list.
            mblnOnlyAllowSelect = value
            ' Setting False shows the create option again but does not switch the mode back.
            radCreateNew.Visible = Not value
            If value Then
                radEditExisting.Visible = True
                radEditExisting.Checked = True
                cboReportTrees.Visible = True
            End If
        End Set
    End Property

    ''' <summary>
    ''' An empty caption keeps the localized label for the edit-existing option.
    ''' </summary>
    Public Sub New(Optional ByVal SelectExistingCaption As String = "")
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _SelectExistingCaption = SelectExistingCaption
    End Sub
End Class
