Option Strict Off
Option Explicit On

''' <summary>
''' Folder-browser flags (BROWSEINFO.ulFlags) that callers give GetUserSelectPath.
''' </summary>
Module modCommonDialog

    Public Enum eBIF
        ''' <summary>Only file-system folders, returned as a full path.</summary>
        BIF_RETURNONLYFSDIRS = 1
        eBIF_ReturnFullPath = 1
        ''' <summary>With an edit box, so a path can also be typed.</summary>
        BIF_RETURNTEXT = 16
    End Enum

End Module
