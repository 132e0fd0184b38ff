' Reads the licence record when constructed, decrypts its expiry value into a date and keeps the
' company key, so later checks need no database access. New calls Class_Initialize, which loads
' the record through GetVirtualDongleDetails and raises the NOT_SERIALISED error when no row comes
' back. Verify and VerifyCompany pass the stored product key, expiry date and company key to a
' late-bound object supplied by the caller. ExpiresOn reads the same stored expiry.
Imports Microsoft.VisualBasic.Compatibility

Friend Class CVirtualDongle
    Private EXPIRY_DATE As String
    Private Const CURR_PRODUCT_GUID As String = "da7d6885-b45c-400d-9653-d63ba6cf2b7c"
    Private CURR_COMPANY_GUID As String
    ''' <summary>
    ''' VerifyWith is an Object, so the Verify call is resolved at run time; it is handed the
    ''' product constant and the expiry, converted back to a Date on each call.
    ''' </summary>
    Public Sub Verify(ByRef VerifyWith As Object)
        VerifyWith.Verify(CURR_PRODUCT_GUID, CDate(EXPIRY_DATE))
    End Sub
    Public Sub VerifyCompany(ByRef VerifyWith As Object)
        VerifyWith.VerifyCompanySerialHash(CURR_COMPANY_GUID)
    End Sub
    Public ReadOnly Property ExpiresOn() As Date
        Get
            ExpiresOn = CDate(EXPIRY_DATE)
        End Get
    End Property
    ''' <summary>
    ''' Turns a short or full English month name into a two-digit month; any name not listed falls
    ''' to "07".
    ''' </summary>
    Private Function ParseMonth(ByVal MonthName As String) As String
        Select Case MonthName
            Case "Jan", "January"
                Return "01"
            Case "Feb", "February"
                Return "02"
            Case "Mar", "March"
                Return "03"
            Case "Apr", "April"
                Return "04"
            Case "May"
                Return "05"
            Case "Jun", "June"
                Return "06"
            Case "Jul", "July"
                Return "07"
            Case "Aug", "August"
                Return "08"
            Case "Sep", "September"
                Return "09"
            Case "Oct", "October"
                Return "10"
            Case "Nov", "November"
                Return "11"
            Case "Dec", "December"
                Return "12"
            Case Else
                Return "07"
        End Select

    End Function
	Private Sub Class_Initialize()
		Dim rstDongle As ADODB.Recordset = GetVirtualDongleDetails()
		Dim bfExpDate As clsBlowfish

		' Both EOF and BOF are true only when the query returned no rows.
		If rstDongle.EOF And rstDongle.BOF Then
			If rstDongle.State = ADODB.ObjectStateEnum.adStateOpen Then
				rstDongle.Close()
			End If
			rstDongle = Nothing
			GLOB.AXLentAdmin.Errors("NOT_SERIALISED").RaiseMe(New Object() {gstrSystemName, GetSeialisationPastTenseVerbAlias(), GetSeialisationPresentTenseVerbAlias()})
			Exit Sub
		Else
			' MapNull turns a null column into an empty string.
			CURR_COMPANY_GUID = MapNull(rstDongle.Fields("company_guid_key").Value, "")
			Dim encodedStr As String = MapNull(rstDongle.Fields("expiry_seed").Value, "")
			'CONVERT ENCODED STR TO DECODED STR....
			bfExpDate = New clsBlowfish
			Dim decodedStr As String = bfExpDate.DecryptString(encodedStr, "BLOWFISH_KEY_PLACEHOLDER", False)
			' The decrypted text must split on single spaces into at least three tokens, day then
			' month name then year; fewer tokens makes dateParts(2) throw.
			Dim dateParts() As String = Split(decodedStr, " ")
			' Reorders the tokens into year-month-day, so "05 Mar 2030" becomes "2030-03-05".
			decodedStr = dateParts(2) & "-" & ParseMonth(dateParts(1)) & "-" & dateParts(0)
			' CDate yields a Date, and assigning it to the String field stores it as text in the
			' current culture's format.
			EXPIRY_DATE = CDate(decodedStr)

			TraceLogMsg("Decrypting Expiry Date..." & encodedStr, "CALL ROUTINE")
			' Logs True or False: whether the decrypted value, formatted as year/month/day, reads
			' as a date.
			TraceLogMsg(IsDate(VB6.Format(bfExpDate.DecryptString(encodedStr, "BLOWFISH_KEY_PLACEHOLDER", False), "yyyy/MM/dd")), "CALL ROUTINE")
			TraceLogMsg("Decrypted Expiry Date=" & EXPIRY_DATE, "CALL ROUTINE")

			bfExpDate = Nothing
			If rstDongle.State = ADODB.ObjectStateEnum.adStateOpen Then
				rstDongle.Close()
			End If
			rstDongle = Nothing
			Exit Sub
		End If
	End Sub
    Public Sub New()
        ' Running Class_Initialize here fills the fields before any other member can be called.
        Class_Initialize()
    End Sub
End Class
