''' <summary>
''' Reads the newest bi_virtual_dongle row, by highest id, as a recordset.
''' </summary>
Module modVirtualDongle
    Public Function GetVirtualDongleDetails() As ADODB.Recordset
        Return GData.GetDataRecordset("SELECT TOP 1 * from bi_virtual_dongle ORDER BY id DESC")
    End Function
End Module
