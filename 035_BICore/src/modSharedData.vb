Module modSharedData

#Region "API"



    'BIFTable API Calls
    'hWnd - window handle of owner window, or 0 for no owner window.
    'nFolder - specifies the required special folder. See SHGetFolderPath
    '           Msdn documentation for a list of current values of csidl_* constants
    '           Only the default values are listed in modSharedData.
    'hToken - access token. Generally 0 is OK
    'dwFlags - flags to create the folder if it does not exist, and return default directory.
    '           Generally this is 0.
    'pszPath - zero-terminated buffer for the path
    Private Declare Function SHGetFolderPath Lib "shfolder" Alias "SHGetFolderPathA" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByVal hToken As Integer, ByVal dwFlags As Integer, ByVal pszPath As String) As Integer

    Private Const S_OK As Integer = 0
    Private Const S_FALSE As Integer = 1
    Private Const E_INVALIDARG As Integer = -2147024809

    Private Const CSIDL_LOCAL_APPDATA As Integer = 28
    Private Const CSIDL_FLAG_CREATE As Integer = &H8000 'new for XP. or this with CSIDL to force create

    Private Const SHGFP_TYPE_CURRENT As Short = &H0 'want current value of folder
    Private Const SHGFP_TYPE_DEFAULT As Short = &H1 'want default value of folder

    'length of buffer - don't count on this length
    Private Const MAX_PATH As Short = 260 'msdn says use this #def from the C++ lang


#End Region


#Region "Error Handling"


#End Region


#Region "'WIA Code"


#End Region


#Region "'Shared Data"

    Public Function GetUserDataFolder() As String

        Dim strBuffer As String
        Dim lngResult As Integer

        ' The buffer is pre-filled with MAX_PATH nulls so the API has room to write a
        ' null-terminated path into it.
        strBuffer = New String(Chr(0), MAX_PATH)

        ' The create flag is ORed into the folder ID, so the call asks for the local app data
        ' folder to be created if it is missing, e.g. 28 Or &H8000 = &H801C.
        ' The shell's folder API is a Windows DLL; where it can't be loaded the framework's
        ' local application data folder (created if missing) answers the same question.
        Try
            lngResult = SHGetFolderPath(0, CSIDL_LOCAL_APPDATA Or CSIDL_FLAG_CREATE, 0, SHGFP_TYPE_CURRENT, strBuffer)
        Catch ex As DllNotFoundException
            strBuffer = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData, Environment.SpecialFolderOption.Create) & Chr(0)
            lngResult = S_OK
        End Try

        ' Only S_OK assigns a result. S_FALSE shows a message and other codes do nothing, so both
        ' return Nothing, while E_INVALIDARG raises an error.
        Select Case lngResult
            Case S_OK
                ' The path is the text before the first null the API wrote.
                strBuffer = Left(strBuffer, InStr(1, strBuffer, Chr(0)) - 1)
                GetUserDataFolder = strBuffer
            Case S_FALSE
                MsgBox("The folder does not exist", MsgBoxStyle.OkOnly, "", "", 0)
            Case E_INVALIDARG
                Err.Raise(vbObjectError, "GetUserDataFolder", "An invalid folder ID was specified")
        End Select

    End Function

#End Region

End Module
