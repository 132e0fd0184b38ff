''' <summary>
''' A check box carrying the caption, in place of the hidden text box. MyValue and Value are the
''' check state.
''' </summary>
Public Class ucALCheck
    Inherits ucInheritableSelectControl
    Private WithEvents mchkValue As CheckBox

    Public Sub New()
        Me.New("")
    End Sub
    Public Sub New(ByVal Caption As String)
        MyBase.New()
        MyBase.TextBox1.Visible = False
        mchkValue = New CheckBox
        mchkValue.AutoSize = True
        mchkValue.Text = Caption
        mchkValue.Top = MyBase.TextBox1.Top
        Me.Controls.Add(mchkValue)
    End Sub

    Public Shadows Property MyValue() As Boolean
        Get
            Return mchkValue.Checked
        End Get
        Set(ByVal Value As Boolean)
            mchkValue.Checked = Value
        End Set
    End Property

    Public Overrides Property Value() As Object
        Get
            Return mchkValue.Checked
        End Get
        Set(ByVal Value As Object)
            mchkValue.Checked = CBool(Value)
        End Set
    End Property

    Private Sub mchkValue_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mchkValue.CheckedChanged
        ' The base records the change through its text box.
        MyBase.MyValue = mchkValue.Checked.ToString
    End Sub

    Public Overrides Sub SelectData()
    End Sub

    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return False
        End Get
    End Property
End Class
