Module modBLOB
    ''' <summary>
    ''' Chunk size in bytes for binary reads and writes, and in characters for strings.
    ''' </summary>
    Const BLOCK_SIZE As Short = 16384

    ''' <summary>
    ''' Reads ActualSize in BLOCK_SIZE chunks. An empty field returns vbNullString without calling
    ''' GetChunk.
    ''' </summary>
    Public Function BlobToString(ByVal fld As ADODB.Field) As String
        Dim strData As String = vbNullString
        Dim intOffset As Integer
        Dim intSize As Integer

        intSize = fld.ActualSize

        Do Until intOffset = intSize
            ' The last read takes only the remainder, e.g. size 40000 reads 16384, 16384 and 7232.
            If intSize - intOffset < BLOCK_SIZE Then
                'read the last bytes of data
                strData = strData & fld.GetChunk(intSize - intOffset)
                'update the offset so the loop will exit
                intOffset = intSize
            Else
                'read another chunk from the BLOB
                strData = strData & fld.GetChunk(BLOCK_SIZE)
                'update the offset
                intOffset = intOffset + BLOCK_SIZE

            End If

        Loop

        BlobToString = strData
    End Function


    ''' <summary>
    ''' A file up to Threshold (default 1048576 bytes) is assigned in one step, and a larger one is
    ''' appended in chunks. Only adLongVarBinary and adLongVarChar fields are written; other types
    ''' are left unchanged. The length must fit an Integer for CInt.
    ''' </summary>
    Public Sub FileToBlob(ByVal FName As String, ByRef fld As ADODB.Field, Optional ByRef Threshold As Integer = 1024 * 1024)
        Dim intFileSize As Integer
        Dim bytData() As Byte
        Dim intOffset As Integer
        Dim movFile As System.IO.FileStream
        Dim utfDecoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()
        Dim chrData() As Char

        movFile = New System.IO.FileStream(FName, System.IO.FileMode.Open, System.IO.FileAccess.Read)

        ' For binary data fields, brute force works fine, or we can do it by chunks...
        Try
            intFileSize = CInt(movFile.Length)

            Select Case fld.Type
                Case ADODB.DataTypeEnum.adLongVarBinary
                    If intFileSize > Threshold Then
                        Do Until intOffset = intFileSize
                            If intFileSize - intOffset < BLOCK_SIZE Then
                                'open a buffer the size of the remaining data
                                ReDim bytData(intFileSize - intOffset - 1)
                                'read the last bytes of data from the file
                                movFile.Read(bytData, 0, intFileSize - intOffset)
                                'update the offset so the loop will exit
                                intOffset = intFileSize

                            Else
                                'open a buffer the size of a data block
                                ReDim bytData(BLOCK_SIZE - 1)
                                'read another chunk from the file
                                movFile.Read(bytData, 0, BLOCK_SIZE)
                                'update the offset
                                intOffset = intOffset + BLOCK_SIZE
                            End If
                            fld.AppendChunk(bytData)
                        Loop

                    Else
                        ' For an empty file this is ReDim bytData(-1), a zero-length array.
                        ReDim bytData(intFileSize - 1)
                        movFile.Read(bytData, 0, intFileSize)
                        fld.Value = bytData
                    End If
                Case ADODB.DataTypeEnum.adLongVarChar
                    If intFileSize > Threshold Then
                        Do Until intOffset = intFileSize
                            If intFileSize - intOffset < BLOCK_SIZE Then
                                'open a buffer the size of the remaining data
                                ReDim bytData(intFileSize - intOffset - 1)
                                'read the last bytes of data from the file
                                movFile.Read(bytData, 0, intFileSize - intOffset)
                                'update the offset so the loop will exit
                                intOffset = intFileSize

                            Else
                                'open a buffer the size of a data block
                                ReDim bytData(BLOCK_SIZE - 1)
                                'read another chunk from the file
                                movFile.Read(bytData, 0, BLOCK_SIZE)
                                'update the offset
                                intOffset = intOffset + BLOCK_SIZE
                            End If
                            ' Text fields receive the file bytes decoded as UTF-8.
                            ReDim chrData(utfDecoder.GetCharCount(bytData, 0, bytData.Length, intOffset = intFileSize) - 1)
                            utfDecoder.GetChars(bytData, 0, bytData.Length, chrData, 0, intOffset = intFileSize)
                            fld.AppendChunk(New String(chrData))
                        Loop

                    Else

                        ReDim bytData(intFileSize - 1)
                        movFile.Read(bytData, 0, intFileSize)
                        fld.Value = System.Text.Encoding.UTF8.GetString(bytData)
                    End If

            End Select
        Finally
            If movFile IsNot Nothing Then
                movFile.Dispose()
            End If
        End Try


    End Sub
    ''' <summary>
    ''' Chunks are counted in characters. An empty string appends nothing and leaves the field as it
    ''' was.
    ''' </summary>
    Public Sub StringToBlob(ByVal fld As ADODB.Field, ByVal StringToWrite As String)
        Dim strData As String
        Dim intOffset As Integer
        Dim intSize As Integer

        intSize = Len(StringToWrite)

        Do Until intOffset = intSize
            If intSize - intOffset < BLOCK_SIZE Then
                'read the last bytes of data
                strData = Mid(StringToWrite, intOffset + 1, intSize - intOffset)
                'update the offset so the loop will exit
                intOffset = intSize
            Else
                'read another chunk from the BLOB
                strData = Mid(StringToWrite, intOffset + 1, BLOCK_SIZE)
                'update the offset
                intOffset = intOffset + BLOCK_SIZE
            End If

            fld.AppendChunk(strData)
        Loop


    End Sub

    ''' <summary>
    ''' Reads until a chunk shorter than BLOCK_SIZE or a null. When the size is an exact multiple of
    ''' 16384, the next GetChunk returning null ends the loop. With no bytes at all,
    ''' Image.FromStream raises an error.
    ''' </summary>
    Public Sub BlobToPictureControl(ByRef BlobField As ADODB.Field, ByRef PictureControl As System.Windows.Forms.PictureBox)
        Dim imgBytes As New List(Of Byte)()

        Dim bytes
        Do
            bytes = BlobField.GetChunk(BLOCK_SIZE)
            If IsDBNull(bytes) Then Exit Do
            imgBytes.AddRange(bytes)
        Loop While bytes.Length = BLOCK_SIZE

        PictureControl.Image = (System.Drawing.Image.FromStream(New IO.MemoryStream(imgBytes.ToArray)))
    End Sub
    ''' <summary>
    ''' Same reading rule as BlobToPictureControl, but the image is returned through Picture.
    ''' </summary>
    Public Sub BlobToPicture(ByRef BlobField As ADODB.Field, ByRef Picture As System.Drawing.Image)
        Dim imgBytes As New List(Of Byte)()

        Dim bytes
        Do
            bytes = BlobField.GetChunk(BLOCK_SIZE)
            If IsDBNull(bytes) Then Exit Do
            imgBytes.AddRange(bytes)
        Loop While bytes.Length = BLOCK_SIZE

        Picture = (System.Drawing.Image.FromStream(New IO.MemoryStream(imgBytes.ToArray)))
    End Sub

End Module
