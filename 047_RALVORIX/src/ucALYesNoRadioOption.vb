''' <summary>
''' Boolean choice control that hides the inherited text box and shows Yes and No radio buttons in
''' its place. Selectable is False and SelectData does nothing. Value reads the Yes button's checked
''' state and writes both buttons as well as the base MyValue string. The radios are created in the
''' constructors and moved to the text box's row on every size change.
''' </summary>
Public Class ucALYesNoRadioOption
    Inherits ucInheritableSelectControl
    Dim mradYes As RadioButton
    Dim mradNo As RadioButton

#Region "Inherited ReadOnly Properties"
    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return False
        End Get
    End Property
#End Region
#Region "Inherited Methods"
    Public Overrides Sub SelectData()
    End Sub
#End Region
#Region "Inherited Constructors"
    Public Sub New()
        MyBase.New()
        MyBase.TextBox1.Visible = False
        AddRadios()
    End Sub
    Public Sub New(ByVal Caption As String)
        MyBase.New(Caption)
        AddRadios()
        MyBase.TextBox1.Visible = False
    End Sub
    Public Sub New(ByVal Caption As String, ByVal Value As Boolean)
        MyBase.New(Caption, Value)
        AddRadios()
        MyBase.TextBox1.Visible = False
        ' Value is set only after AddRadios, because the setter uses both radio fields.
        Me.Value = Value
    End Sub
#End Region
#Region "Inherited Properties"
    Public Overrides Property Value() As Object
        Get
            Return mradYes.Checked
        End Get
        Set(ByVal Value As Object)
            ' CBool accepts values such as True, "False" or a number. A value that cannot be
            ' converted throws InvalidCastException.
            mradYes.Checked = CBool(Value)
            mradNo.Checked = Not CBool(Value)
            MyValue = Value.ToString
        End Set
    End Property
#End Region

    Private Sub AddRadios()
        mradYes = New RadioButton
        mradNo = New RadioButton

        mradYes.Visible = True
        mradNo.Visible = True

        mradYes.Text = "Yes"
        mradNo.Text = "No"

        mradYes.AutoSize = True
        mradNo.AutoSize = True

        Me.Controls.Add(mradYes)
        Me.Controls.Add(mradNo)
    End Sub

    Private Sub ucALYesNoRadioOption_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        mradYes.Top = MyBase.TextBox1.Top
        mradNo.Top = MyBase.TextBox1.Top

        ' No is placed 10 pixels right of Yes. For example, Yes at Left 0 with an auto-sized Width
        ' of 45 puts No at Left 55.
        mradNo.Left = mradYes.Left + mradYes.Width + 10
    End Sub
End Class
