' A user control that edits one journal line: description, account, contra account, cost code,
' reference, date and a debit or credit amount. Typing into either amount box resets the other box
' to 0, so at most one side holds a value. Two flags mark a reset written by code, so the other
' box's TextChanged handler does not reset the first box in return. The amount getters parse the
' box text and read unparsable text as 0.
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class ucJournalPost

    ''' <summary>
    ''' True only while txtDebitAmount's handler writes "0" into the credit box. The credit handler
    ''' uses it to recognise that write as coming from code.
    ''' </summary>
    Dim mblnUserChangingDebitValue As Boolean
    Dim mblnUserChangingCreditValue As Boolean

    Private Sub txtDescription_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDescription.TextChanged

    End Sub

    Private Sub ucJournalPost_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Public Property Description() As String
        Get
            Return txtDescription.Text
        End Get
        Set(ByVal Value As String)
            txtDescription.Text = Value
        End Set

    End Property

    Public Property AccountCode() As String
        Get
            ' Returns the combo's SelectedValue, which is Nothing when no item is selected.
            Return cboAccount.SelectedValue
        End Get

        Set(ByVal Value As String)
            ' Null or empty input leaves the current selection unchanged instead of clearing it.
            If Not String.IsNullOrEmpty(Value) Then
                cboAccount.SelectedValue = Value
            End If
        End Set
    End Property

    Public Property ContraAccountCode() As String
        Get
            Return cboContraAccount.SelectedValue
        End Get

        Set(ByVal Value As String)
            If Not String.IsNullOrEmpty(Value) Then
                cboContraAccount.SelectedValue = Value
            End If
        End Set
    End Property

    Public Property CostCode() As String
        Get
            Return cboCostCode.SelectedValue
        End Get

        Set(ByVal Value As String)
            If Not String.IsNullOrEmpty(Value) Then
                cboCostCode.SelectedValue = Value
            End If
        End Set
    End Property

    Public Property Reference() As String
        Get
            Return txtReference.Text
        End Get

        Set(ByVal Value As String)
            txtReference.Text = Value
        End Set
    End Property

    Public Property JournalDate() As Date
        Get
            Return UcALDate1.MyValue
        End Get
        Set(ByVal value As DateTime)
            UcALDate1.MyValue = value
        End Set
    End Property

    Public Property DebitAmount() As Double
        Get
            Dim dblAmount As Double
            ' If TryParse fails, dblAmount is left at 0, so blank or non-numeric text such as
            ' "abc" reads as 0.
            Double.TryParse(txtDebitAmount.Text, dblAmount)
            Return dblAmount
        End Get
        Set(ByVal value As Double)
            ' This write raises TextChanged, which zeroes the credit box. If both amounts are set,
            ' only the one set last keeps its value.
            txtDebitAmount.Text = value
        End Set
    End Property

    Public Property CreditAmount() As Double
        Get
            Dim dblAmount As Double
            Double.TryParse(txtCreditAmount.Text, dblAmount)
            Return dblAmount
        End Get
        Set(ByVal value As Double)
            txtCreditAmount.Text = value
        End Set
    End Property

    Private Sub txtDebitAmount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtDebitAmount.TextChanged
        ' The credit handler wrote this value, so the debit box keeps it. The flag is cleared and
        ' nothing more is done.
        If mblnUserChangingCreditValue Then
            mblnUserChangingDebitValue = False
        Else
            ' Trace for typing "50" here: the flag is set, credit becomes "0", and the credit
            ' handler sees the flag and skips zeroing debit. The flag is then reset.
            mblnUserChangingDebitValue = True
            txtCreditAmount.Text = 0
            mblnUserChangingDebitValue = False
        End If
    End Sub

    Private Sub txtCreditAmount_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtCreditAmount.TextChanged
        ' The debit handler wrote this value, so the credit box is not reset.
        If mblnUserChangingDebitValue Then
            mblnUserChangingCreditValue = False
        Else
            mblnUserChangingCreditValue = True
            ' This zeroes debit whenever credit changes, including when CreditAmount is set from
            ' code.
            txtDebitAmount.Text = 0
            mblnUserChangingCreditValue = False
        End If
    End Sub

End Class
