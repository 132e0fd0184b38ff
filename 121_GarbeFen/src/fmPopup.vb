''' <summary>
''' Modal chooser that offers the first two paths of the list it is built with, one on each of two
''' buttons. A button click stores the matching list entry in SelectedPath and closes the form.
''' Cancel closes it without setting SelectedPath. fmTenantViewer shows this form when it finds more
''' than one repository catalog, then reads SelectedPath afterwards.
''' </summary>
Public Class fmPopup
    Private gSelectedPath As String
    Private gReposList As ArrayList

    Public Property SelectedPath() As String
        Get
            Return gSelectedPath
        End Get
        Set(ByVal value As String)
            gSelectedPath = value
        End Set
    End Property

    Public Property RepositoryList() As ArrayList
        Get
            Return gReposList
        End Get
        Set(ByVal value As ArrayList)
            gReposList = value
        End Set
    End Property

    Public Sub New(ByVal ReposList As ArrayList)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        RepositoryList = ReposList

    End Sub

    Private Sub fmPopup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnRepos1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRepos1.Click
        SelectedPath = RepositoryList.Item(0)
        Me.Close()
    End Sub

    Private Sub btnRepos2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRepos2.Click
        ' Needs at least two entries in the list; a shorter list makes Item(1) throw.
        SelectedPath = RepositoryList.Item(1)
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
