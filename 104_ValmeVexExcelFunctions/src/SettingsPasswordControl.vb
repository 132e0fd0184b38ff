Imports ValmeVex.Data.MemoryDB

''' <summary>
''' Validates new passwords and security answers and checks entered values against encrypted entries
''' in the BudgetSetting table. Every failure is reported by raising ErrorHasOccured, and the caller
''' only receives False.
''' </summary>
Public Class SettingsPasswordControl
    ''' <summary>
    ''' Holds the most recent query result. Each lookup overwrites it, so it carries no state from
    ''' one call to the next.
    ''' </summary>
    Private result As IResultSet
    ''' <summary>
    ''' Shared cipher instance, used to decrypt stored values for comparison and to encrypt new
    ''' ones.
    ''' </summary>
    Private encryption = New clsBlowfish()

    Public Event ErrorHasOccured As Action(Of ErrorOccured)

    Public Sub New()
        ' Each instance routes its error events to ThisAddIn.ShowError, so failures reach the user
        ' as messages.
        AddHandler ErrorHasOccured, AddressOf ThisAddIn.ShowError
    End Sub

    ''' <summary>
    ''' Checks the length first and then equality. Each failing branch raises one error with its own
    ''' resource strings and returns False.
    ''' </summary>
    Public Function ValidatePassword(password1 As String, password2 As String) As Boolean
        ' A password needs at least three characters, so "ab" fails here even when both entries
        ' match.
        If password1.Length > 2 Then
            If PasswordMatch(password1, password2) Then
                Try

                    Return True
                Catch ex As Exception
                    ValidatePassword = False
                    CreateError("Oooops!", ex.Message)
                End Try
            Else
                ValidatePassword = False
                CreateError(StringResourceTable.GetStringByResourceID("BUDGETING_ERR_CREATEPASSWORD_NOMATCH_TITLE", New String() {}), StringResourceTable.GetStringByResourceID("BUDGETING_ERR_CREATEPASSWORD_NOMATCH_TEXT", New String() {}))
            End If
        Else
            ValidatePassword = False
            CreateError(StringResourceTable.GetStringByResourceID("BUDGETING_ERR_CREATEPASSWORD_MINLENGTH_TITLE", New String() {}), StringResourceTable.GetStringByResourceID("BUDGETING_ERR_CREATEPASSWORD_MINLENGTH_TEXT", New String() {}))
        End If
    End Function

    Public Function ValidateSecurityAnswers(answer1 As String, answer2 As String, answer3 As String) As Boolean
        ' Each answer is trimmed before the check, so an answer of only spaces counts as missing.
        ' All three answers must be filled.
        If String.IsNullOrEmpty(answer1.Trim()) Or String.IsNullOrEmpty(answer2.Trim()) Or String.IsNullOrEmpty(answer3.Trim()) Then
            ValidateSecurityAnswers = False
            CreateError(StringResourceTable.GetStringByResourceID("BUDGETING_ERR_CREATEPASSWORD_QUESTION_NOTANSWERED_TITLE", New String() {}), StringResourceTable.GetStringByResourceID("BUDGETING_ERR_CREATEPASSWORD_QUESTION_NOTANSWERED_TEXT", New String() {}))
        Else
            ValidateSecurityAnswers = True
        End If
    End Function

    Public Sub savePassword(password As String)
        Encrypt(password)
    End Sub

    Public Sub UpdatePassword(password As String)

    End Sub

    Public Sub SaveSecurityAnswers(answers As Dictionary(Of String, String))

    End Sub

    Public Function PasswordExists() As Boolean
        ' Returns True when any BudgetSetting row has the key "Password". The stored value is
        ' neither read nor decrypted.
        Return ThisAddIn.CurrentWBMemStore.ReportDB.SELECT.TOP(1).COLUMN("Value").FROM("BudgetSetting").WHERE.COLUMN("Key").EQUALSTO("Password").Execute().Rows.Count > 0
    End Function

    Public Function isCorrectPassword(password As String) As Boolean
        result = ThisAddIn.CurrentWBMemStore.ReportDB.SELECT.TOP(1).COLUMN("Value").FROM("BudgetSetting").WHERE.COLUMN("Key").EQUALSTO("Password").Execute()
        ' AndAlso keeps DecryptString from running when no row exists. A missing password
        ' therefore ends in the same error branch as a wrong one.
        If (result.Rows.Count > 0) AndAlso (encryption.DecryptString(result.Rows(0).Values(0).ToString).Equals(password)) Then
            Return True
        Else
            CreateError(StringResourceTable.GetStringByResourceID("BUDGETING_LOGIN_PASSWORDKNOWN_ERROR_HEADING", New String() {}), StringResourceTable.GetStringByResourceID("BUDGETING_LOGIN_PASSWORDKNOWN_ERROR_TEXT", New String() {}))
            Return False
        End If
    End Function

    ''' <summary>
    ''' Uses the same lookup and comparison as isCorrectPassword. Only the error text differs, so
    ''' the message fits the change-password case.
    ''' </summary>
    Public Function IsCorrectPasswordForChange(password As String) As Boolean
        result = ThisAddIn.CurrentWBMemStore.ReportDB.SELECT.TOP(1).COLUMN("Value").FROM("BudgetSetting").WHERE.COLUMN("Key").EQUALSTO("Password").Execute()
        If (result.Rows.Count > 0) AndAlso (encryption.DecryptString(result.Rows(0).Values(0).ToString).Equals(password)) Then
            Return True
        Else
            CreateError(StringResourceTable.GetStringByResourceID("BUDGETING_CHANGE_PASSWORD_INCORRECT_HEADING", New String() {}), StringResourceTable.GetStringByResourceID("BUDGETING_CHANGE_PASSWORD_INCORRECT_TEXT", New String() {}))
            Return False
        End If
    End Function

    Public Function PasswordMatch(password1 As String, password2 As String) As Boolean
        ' String.Equals compares ordinally and is case-sensitive, so "Abc" and "abc" do not match.
        Return password1.Equals(password2)
    End Function

    Private Function Encrypt(value As String) As String
        Return encryption.EncryptString(value)
    End Function

    Private Function Decrypt(value As String) As String
        Return encryption.DecryptString(value)
    End Function

    ''' <summary>
    ''' Each dictionary key names a BudgetSetting row. The decrypted value of that row must equal
    ''' the supplied answer.
    ''' </summary>
    Public Function AreSecurityAnswersCorrect(answers As Dictionary(Of String, String)) As Boolean
        Dim isCorrect As Boolean = True
        For Each pair In answers
            result = ThisAddIn.CurrentWBMemStore.ReportDB.SELECT.TOP(1).COLUMN("Value").FROM("BudgetSetting").WHERE.COLUMN("Key").EQUALSTO(pair.Key).Execute()

            If Not CStr(encryption.DecryptString(result.Rows(0).Values(0).ToString)).Equals(pair.Value) Then
                isCorrect = False
                ' Stops at the first wrong answer, so later keys are not queried and only one
                ' error is raised.
                Exit For
            End If
        Next

        If Not isCorrect Then
            CreateError(StringResourceTable.GetStringByResourceID("BUDGETING_ERR_SECURITYQUESTIONS_NOMATCH_TITLE", New String() {}), StringResourceTable.GetStringByResourceID("BUDGETING_ERR_SECURITYQUESTIONS_NOMATCH_TEXT", New String() {}))
        End If
        Return isCorrect
    End Function

    ''' <summary>
    ''' Packs the heading, the text and an optional exception into an ErrorOccured and raises it.
    ''' The subscribed handler decides how it is shown.
    ''' </summary>
    Private Sub CreateError(heading As String, text As String, Optional Ex As Exception = Nothing)
        Dim err As New ErrorOccured
        err.ErrorHeading = heading
        err.ErrorText = text
        If Ex IsNot Nothing Then err.TheError = Ex
        RaiseEvent ErrorHasOccured(err)
    End Sub
End Class
