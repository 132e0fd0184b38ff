''' <summary>
''' Prompt form that collects one string from the user. OK and Cancel state is read straight from
''' the OK/Cancel control. Both buttons only hide the form, so the caller can still read Value
''' afterwards. The constructor sets the title, position, default text and optional masking.
''' </summary>
Public Class frmInputString

    Public ReadOnly Property Cancelled() As Boolean
        Get
            ' The pressed state lives in UcOKCancel1; this form keeps no flag of its own.
            Return UcOKCancel1.Cancel
        End Get
    End Property

    Public ReadOnly Property OK() As Boolean
        Get
            Return UcOKCancel1.OK
        End Get
    End Property

    Public Property Value() As String
        Get
            Return txtInput.Text
        End Get
        Set(ByVal value As String)
            txtInput.Text = value
        End Set
    End Property

    Private Sub UcOKCancel1_CancelPressed() Handles UcOKCancel1.CancelPressed
        Me.Hide()
    End Sub

    Private Sub UcOKCancel1_OKPressed() Handles UcOKCancel1.OKPressed
        Me.Hide()
    End Sub

    Public Sub New(ByVal Title As String, Optional ByVal CenterToScreen As Boolean = False, Optional ByRef CenterToParent As Boolean = True, Optional ByVal DefaultString As String = "", Optional ByVal Password As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        Me.Text = Title

        ' Screen centring wins; parent centring is used only when CenterToScreen is False.
        If CenterToScreen Then
            Me.CenterToScreen()
        ElseIf CenterToParent Then
            Me.CenterToParent()
        End If

        txtInput.Text = DefaultString

        If Password Then
            ' Masking affects only the display; Value still returns the typed text unmasked.
            txtInput.PasswordChar = "*"c
        End If
    End Sub

    Private Sub UcOKCancel1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub frmInputString_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
