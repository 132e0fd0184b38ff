''' <summary>
''' Abstract control with an optional caption above a text box and a button on its right; a subclass
''' supplies Selectable, which sets button visibility at construction, and SelectData, run on each
''' button click. The text box is read-only unless Editable is set true, and Value and MyValue pass
''' through its text, storing Nothing as an empty string. Each text change sets MyDataChanged and
''' raises Changed; the control itself only sets the flag true. On resize the button moves to the
''' right edge, the text box width becomes the button's left minus 5, the caption layout reruns,
''' then ResizeExtra and Resized follow.
''' </summary>
Public MustInherit Class ucInheritableSelectControl
    Inherits System.Windows.Forms.UserControl

    Private mblnMyDataChanged As Boolean
    Private mstrControlCaption As String

    Public Event Changed()
    Public Event Resized()

    Public MustOverride Sub SelectData()
    Protected MustOverride ReadOnly Property Selectable() As Boolean

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        TextBox1.Width = Button1.Right - Button1.Width - 5
        Caption = ""
        TextBox1.ReadOnly = True

        Button1.Visible = Selectable

    End Sub


    Public Sub New(ByVal Caption As String)

        Me.New()
        Me.Caption = Caption

    End Sub
    Public Sub New(ByVal Caption As String, ByVal Value As String)

        Me.New(Caption)
        MyValue = Value

    End Sub

    Public Property MyValue() As String
        Get
            MyValue = TextBox1.Text
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then Value = ""
            TextBox1.Text = Value
        End Set
    End Property

    Public Property MyDataChanged() As Boolean
        Get
            MyDataChanged = mblnMyDataChanged
        End Get
        Set(ByVal Value As Boolean)
            mblnMyDataChanged = Value
        End Set
    End Property

    Public Overridable Property Value() As Object
        Get
            Return MyValue
        End Get
        Set(ByVal Value As Object)
            MyValue = Value
        End Set
    End Property

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged

        MyDataChanged = True
        RaiseEvent Changed()

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        SelectData()

    End Sub

    Public Overridable Property SelectMessage() As String
        Get

        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    Public Property MaxLength() As Integer
        Get
            Return TextBox1.MaxLength
        End Get
        Set(ByVal Value As Integer)
            TextBox1.MaxLength = Value
        End Set
    End Property
    Public WriteOnly Property Editable() As Boolean
        Set(ByVal Value As Boolean)
            If Value = True Then
                TextBox1.ReadOnly = False
            Else
                TextBox1.ReadOnly = True
            End If
        End Set
    End Property

    Private Sub ucInheritableSelectControl_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.SizeChanged

        Button1.Left = Me.Width - Button1.Width
        TextBox1.Width = Button1.Right - Button1.Width - 5

        Button1.Height = TextBox1.Height

        ResizeSplitter()
        ResizeExtra()
        RaiseEvent Resized()

    End Sub

    Public Property Caption() As String
        Get
            Caption = mstrControlCaption
        End Get
        Set(ByVal Value As String)
            mstrControlCaption = Value
            lblCaption.Text = mstrControlCaption
            ResizeSplitter()

        End Set
    End Property

    Private Sub ResizeSplitter()

        If Not mstrControlCaption Is Nothing Then

            If mstrControlCaption.Length > 0 Then

                lblCaption.Visible = True
                Me.Height = lblCaption.Height + TextBox1.Height + 5
                TextBox1.Top = lblCaption.Height + 5
                Button1.Top = lblCaption.Height + 5

            Else

                lblCaption.Visible = False
                Me.Height = TextBox1.Height + 5
                TextBox1.Top = 0
                Button1.Top = 0

            End If
        End If

    End Sub

    Friend Overridable Sub ResizeExtra()

    End Sub
End Class
