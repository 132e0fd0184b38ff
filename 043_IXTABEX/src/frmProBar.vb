''' <summary>
''' Progress window driven by assigning CurVal. The constructor sets the range through MinVal and
''' MaxVal, which push it into the progress bar. Each CurVal assignment shows the form unless
''' KeepHidden is set, updates the bar and label, and pumps pending messages. It then closes the
''' form when the value reaches the maximum. ProgressMessage sets a text line and docks the bar to
''' the bottom.
''' </summary>
Public Class frmProBar

    Private m_Prog As String
    Private m_Max As Integer
    Private m_Min As Integer
    Private m_CurVal As Integer
    Private m_Message As String
    Dim mblnKeepHidden As Boolean

    Public Property KeepHidden() As Boolean
        Get
            Return mblnKeepHidden
        End Get
        Set(ByVal value As Boolean)
            mblnKeepHidden = value
        End Set
    End Property

    Public Property MaxVal() As Object
        Get
            Return m_Max
        End Get
        Set(ByVal value As Object)
            ' CInt rounds numeric input and throws on values it cannot convert.
            m_Max = CInt(value)
            prgStatus.Maximum = m_Max
        End Set
    End Property

    Public Property MinVal() As Object
        Get
            Return m_Min
        End Get
        Set(ByVal value As Object)
            m_Min = CInt(value)
            prgStatus.Minimum = m_Min
        End Set
    End Property

    Public Property CurVal() As Object
        Get
            Return m_CurVal
        End Get
        Set(ByVal value As Object)
            ' Show is called on every update, so a window hidden earlier reappears unless
            ' KeepHidden is set.
            If Not mblnKeepHidden Then
                MyBase.Show()
            End If
            m_CurVal = CInt(value)
            ' The ProgressBar throws if the value lies outside Minimum..Maximum; for New(0, 10),
            ' setting 11 fails here.
            prgStatus.Value = m_CurVal
            lblProg.Text = CStr(m_CurVal)
            prgStatus.Refresh()
            ' DoEvents lets the form repaint while a long loop runs on the UI thread.
            Application.DoEvents()
            ' Closes only on exact equality; with New(0, 5), setting 5 closes the form, while
            ' jumping past 5 would already throw above.
            If m_CurVal = m_Max Then
                Close()
            End If
        End Set
    End Property

    Public Sub New(ByVal Min As Integer, ByVal Max As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The range is set through the properties so the bar's Minimum and Maximum are updated
        ' too.
        MinVal = Min
        MaxVal = Max
    End Sub

    Public Property ProgressMessage() As Object
        Get
            Return m_Message
        End Get
        Set(ByVal value As Object)
            m_Message = CStr(value)
            lblmsg.Text = m_Message
            ' Once a message is shown, the bar moves to the bottom edge to leave room for it.
            prgStatus.Dock = DockStyle.Bottom
        End Set
    End Property

    Private Sub SplitContainer1_Panel1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles SplitContainer1.Panel1.Paint

    End Sub
End Class
