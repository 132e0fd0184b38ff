Option Strict Off
Option Explicit On

''' <summary>
''' The product name shown in message box titles and error sources.
''' </summary>
Friend Module modSharedEvdaviaConstants
    Public gstrSystemName As String = "Evdavia"
End Module
