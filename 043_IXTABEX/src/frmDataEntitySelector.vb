''' <summary>
''' Form that lets the user pick one object of a data entity and hands back its ID. The constructor
''' first runs InitializeComponent, then Build creates the selector control and places it in the
''' split container's first panel, then sets the title and position. Pressing OK or Cancel, or
''' making a selection in the list, sets the Cancelled flag and hides the form rather than closing
''' it. The caller can therefore still read SelectedObjectID afterwards, which gives -1 after a
''' cancel.
''' </summary>
Public Class frmDataEntitySelector

    Dim mblnCancelled As Boolean
    ''' <summary>
    ''' WithEvents is needed for the Handles clause on SelectionMade, which takes effect once Build
    ''' assigns this field.
    ''' </summary>
    Private WithEvents UcDataEntitySelector1 As ucDataEntitySelector

    Public Property Cancelled() As Boolean
        Get
            Return mblnCancelled
        End Get
        Set(ByVal value As Boolean)
            mblnCancelled = value
        End Set
    End Property

    Private Sub Build(ByRef objDataEntity As FENVELIN.CDataEntity, Optional ByVal SearchList As Object = Nothing, Optional ByVal OrderByProperty As String = "", Optional ByVal IncludeID As Boolean = False)
        ' The selector is built in code because its constructor takes the entity and the search,
        ' ordering and ID options.
        Me.UcDataEntitySelector1 = New ucDataEntitySelector(objDataEntity, SearchList, OrderByProperty, IncludeID)
        Me.UcDataEntitySelector1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcDataEntitySelector1.Location = New System.Drawing.Point(0, 0)
        Me.UcDataEntitySelector1.Name = "UcDataEntitySelector1"
        ' Starts with no selection; -1 is the same value SelectedObjectID reports after a cancel.
        Me.UcDataEntitySelector1.SelectedObjectID = -1
        Me.UcDataEntitySelector1.Size = New System.Drawing.Size(428, 250)
        Me.UcDataEntitySelector1.TabIndex = 0
        ' Must run after InitializeComponent, because SplitContainer1 is created there.
        Me.SplitContainer1.Panel1.Controls.Add(Me.UcDataEntitySelector1)
    End Sub

    Public ReadOnly Property SelectedObjectID() As Long
        Get
            ' A cancelled dialog gives -1 even if a row was highlighted; otherwise the selector's
            ' current ID is passed through.
            If Cancelled Then
                SelectedObjectID = -1
            Else
                SelectedObjectID = UcDataEntitySelector1.SelectedObjectID
            End If
        End Get
    End Property

    ''' <summary>
    ''' Hide instead of Close keeps the form and its selector alive, so the caller can still read
    ''' the result.
    ''' </summary>
    Private Sub UcOKCancel1_CancelPressed() Handles UcOKCancel1.CancelPressed
        Cancelled = True
        Me.Hide()
    End Sub

    Private Sub UcOKCancel1_OKPressed() Handles UcOKCancel1.OKPressed
        Cancelled = False
        Me.Hide()
    End Sub

    Public Sub New(ByRef objDataEntity As FENVELIN.CDataEntity, ByVal Title As String, Optional ByVal CenterToScreen As Boolean = False, Optional ByRef CenterToParent As Boolean = True, Optional ByVal SearchList As Object = Nothing, Optional ByVal OrderByProperty As String = "", Optional ByVal IncludeID As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Build runs before the title and centring are set, so the control is in place before the
        ' form is positioned.
        Build(objDataEntity, SearchList, OrderByProperty, IncludeID)

        Me.Text = Title

        ' CenterToScreen takes precedence; CenterToParent applies only when screen centring is
        ' off.
        If CenterToScreen Then
            Me.CenterToScreen()
        ElseIf CenterToParent Then
            Me.CenterToParent()
        End If
    End Sub

    ''' <summary>
    ''' A selection made in the list ends the dialog exactly as pressing OK would.
    ''' </summary>
    Private Sub UcDataEntitySelector1_SelectionMade() Handles UcDataEntitySelector1.SelectionMade
        UcOKCancel1_OKPressed()
    End Sub

    Private Sub UcOKCancel1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmDataEntitySelector_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Enter and Escape then trigger the OK and Cancel buttons.
        AcceptButton = UcOKCancel1.OKButton
        CancelButton = UcOKCancel1.CancelButton
    End Sub
End Class
