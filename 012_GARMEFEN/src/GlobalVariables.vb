''' <summary>
''' Holds shared constants: two security object class identifiers and the data output sheet index.
''' </summary>
Module GlobalVariables
    Public Const G_ALC_SECURITY_OBJECT As String = "Plplugd.plsecmaster"
    Public Const G_ALC_SECURITY_FACTORY_OBJ As String = "PLPLUGD.PLSecurerFactory"
    Public Const DATA_OUTPUT_SHEET_INDEX As Long = 1
End Module
