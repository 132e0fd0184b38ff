' Stands in for the Blowfish cipher class the parts share (the parts hold no copy of it); the
' cipher itself is BouncyCastle's BlowfishEngine.
Imports System.IO
Imports System.Text
Imports Org.BouncyCastle.Crypto
Imports Org.BouncyCastle.Crypto.Engines
Imports Org.BouncyCastle.Crypto.Modes
Imports Org.BouncyCastle.Crypto.Paddings
Imports Org.BouncyCastle.Crypto.Parameters

''' <summary>
''' Blowfish with the key given as text. Strings go in as UTF-8 and come back as Base64; files are
''' read and written as bytes. CBCMode False (all callers) is ECB; True chains the blocks (CBC).
''' </summary>
Public Class clsBlowfish

    ''' <summary>
    ''' Encrypts Text with Key and returns the cipher text in Base64. Callers pass 10 for the last
    ''' argument, which Blowfish takes no setting for.
    ''' </summary>
    Public Function EncryptString(ByVal Text As String, ByVal Key As String, Optional ByVal CBCMode As Boolean = False, Optional ByVal Reserved As Integer = 10) As String
        Return Convert.ToBase64String(Process(True, Encoding.UTF8.GetBytes(Text), Key, CBCMode))
    End Function

    ''' <summary>
    ''' Decrypts the Base64 text EncryptString gave, with the same Key and mode.
    ''' </summary>
    Public Function DecryptString(ByVal Text As String, ByVal Key As String, Optional ByVal CBCMode As Boolean = False) As String
        Return Encoding.UTF8.GetString(Process(False, Convert.FromBase64String(Text), Key, CBCMode))
    End Function

    ''' <summary>
    ''' Decrypts the file SourceFile into DestFile.
    ''' </summary>
    Public Sub DecryptFile(ByVal SourceFile As String, ByVal DestFile As String, ByVal CBCMode As Boolean, ByVal Key As String)
        File.WriteAllBytes(DestFile, Process(False, File.ReadAllBytes(SourceFile), Key, CBCMode))
    End Sub

    Private Function Process(ByVal ForEncryption As Boolean, ByVal Data As Byte(), ByVal Key As String, ByVal CBCMode As Boolean) As Byte()
        Dim Engine As IBlockCipher = New BlowfishEngine()
        If CBCMode Then Engine = New CbcBlockCipher(Engine)
        Dim Cipher As New PaddedBufferedBlockCipher(Engine, New Pkcs7Padding())
        ' Blowfish runs the key bytes round and round over its schedule, so a key of under 4 bytes
        ' (the engine's least) is doubled up to the same effect; past 448 bits a key is cut.
        Dim KeyBytes As Byte() = Encoding.UTF8.GetBytes(Key)
        Do While KeyBytes.Length > 0 AndAlso KeyBytes.Length < 4
            KeyBytes = KeyBytes.Concat(KeyBytes).ToArray()
        Loop
        If KeyBytes.Length > 56 Then Array.Resize(KeyBytes, 56)
        Cipher.Init(ForEncryption, New KeyParameter(KeyBytes))
        Return Cipher.DoFinal(Data)
    End Function

End Class
