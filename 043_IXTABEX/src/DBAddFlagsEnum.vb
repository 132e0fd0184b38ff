'Enumeration of all DB properties that can be added
Public Enum DBAddFlagsEnum As Integer
    ''' <summary>
    ''' -1 lies outside the 0 to 7 property range.
    ''' </summary>
    eNone = -1
    eType = 0
    ePath = 1
    eFile = 2
    eDSN = 3
    ePVDB = 4
    eSRV = 5
    eOLAPDB = 6
    ePVDBAUTOCREATEPATH = 7
    ' The same entry methods under the names the calling parts use.
    TextAdd = eType
    FileAdd = eFile
End Enum
