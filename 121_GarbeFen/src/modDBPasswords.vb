''' <summary>
''' Encrypts and decrypts database passwords with clsBlowfish under one key constant fixed in the
''' module. Each call uses a new clsBlowfish and a flag set to False. Encrypt passes 10 as the last
''' argument, as CAsciiScrambler.Scramble does. cTenantConnCache calls both functions to work with
''' DBPswdNoAccess.
''' </summary>
Module modDBPasswords

    Private Const PSWD_ENCRYPT_KEY As String = "<PSWD_ENCRYPT_KEY>"

    Public Function Decrypt(ByVal EncString As String) As String
        Dim lobjBlowfish As New clsBlowfish
        Dim lstrKey As String
        Dim lBoolEnc As Boolean
        Dim lReturn As String

        lstrKey = PSWD_ENCRYPT_KEY
        lBoolEnc = False
        EncString = lobjBlowfish.DecryptString(EncString, lstrKey, lBoolEnc)

        lReturn = EncString

        Return lReturn

    End Function

    Public Function Encrypt(ByVal EncString As String) As String
        Dim lobjBlowfish As New clsBlowfish
        Dim lstrKey As String
        Dim lBoolDe As Boolean
        Dim lReturn As String

        lstrKey = PSWD_ENCRYPT_KEY
        lBoolDe = False
        EncString = lobjBlowfish.EncryptString(EncString, lstrKey, lBoolDe, 10)
        lReturn = EncString

        Return lReturn

    End Function

End Module
