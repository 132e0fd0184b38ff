Public Class CComm

    ''' <summary>
    ''' CC, like ToAddress, may hold several comma-separated addresses.
    ''' </summary>
    Public Sub SendMail(ByVal AttachmentPath As String, ByVal SMTPServer As String, ByVal SMTPPort As Integer, ByVal From As String, ByVal Subject As String, ByVal Message As String, ByVal ToAddress As String, CC As String)
		' ToAddress can consist of many names separated by ,
		Dim pToAddress As String = ToAddress
		Dim pFrom As String = From
		Dim pMessage As String = Message
		Dim pServer As String = SMTPServer
		Dim pSubject As String = Subject
		Dim pPort As Integer = SMTPPort

		Dim pCC As String = CC

		Dim objMail As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage(pFrom, pToAddress, pSubject, pMessage)

		' An empty path, or one naming no existing file, is skipped, and the mail is sent without
		' an attachment.
		If AttachmentPath > "" And Dir(AttachmentPath) <> "" Then
			Dim objAttachment As New System.Net.Mail.Attachment(AttachmentPath)
			objMail.Attachments.Add(objAttachment)
		End If

		If CC > "" Then
			objMail.CC.Add(pCC)
		End If

		' An empty server name falls back to the local machine.
		If pServer = "" Then pServer = "127.0.0.1"

		Dim SMTP As System.Net.Mail.SmtpClient = New System.Net.Mail.SmtpClient(pServer, pPort)
		' Authenticates as the account the process runs under.
		SMTP.Credentials = System.Net.CredentialCache.DefaultNetworkCredentials
		SMTP.Send(objMail)
	End Sub

End Class
