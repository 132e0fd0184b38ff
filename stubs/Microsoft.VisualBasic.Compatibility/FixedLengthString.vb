' Stands in for Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString of the VB6 compatibility
' library: VB6's String * n. A new one holds n Chr(0); a value set is cut to n characters or padded
' with spaces.
Namespace VB6

    Public Class FixedLengthString

        Private ReadOnly mLength As Integer
        Private mValue As String

        Public Sub New(ByVal MaxChars As Integer)
            mLength = MaxChars
            mValue = New String(ChrW(0), MaxChars)
        End Sub

        Public Sub New(ByVal MaxChars As Integer, ByVal InitialValue As String)
            Me.New(MaxChars)
            Value = InitialValue
        End Sub

        Public Property Value As String
            Get
                Return mValue
            End Get
            Set(ByVal NewValue As String)
                If NewValue Is Nothing Then NewValue = ""
                If NewValue.Length >= mLength Then
                    mValue = NewValue.Substring(0, mLength)
                Else
                    mValue = NewValue.PadRight(mLength)
                End If
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return mValue
        End Function

    End Class

End Namespace
