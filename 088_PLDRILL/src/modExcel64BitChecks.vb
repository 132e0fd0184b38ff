' Works out which executable hosts the running code and whether that host is Excel.
' IsRunningInHostedProcessOtherThanExcel compares the upper-cased host file name from
' HostProcessEXEName. HostProcessEXEName strips the folder from the path that GetAppFilename reads
' with GetModuleFileName. GetAppFilename gets its module handle from InstanceToWnd, which walks
' top-level windows through the user32 declarations.
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Module modExcel64BitChecks


    Public Function IsRunningInHostedProcessOtherThanExcel() As Boolean

        'returns true if we are running inside a hosted PLDRILLWrapper.exe 
        'when running debug mode or when compiled and running stand alone
        'from the compiled directory

        Dim strEXE As String = modExcel64BitChecks.HostProcessEXEName
        ' Upper-casing makes the name checks case-insensitive, so "Excel.exe" matches "EXCEL.EXE".
        strEXE = UCase(strEXE)

        ' Only an exact file name of EXCEL.EXE yields False; the wrapper name and any unrecognised
        ' name both yield True.
        If strEXE = "PLDRILLWRAPPER.EXE" Then
            IsRunningInHostedProcessOtherThanExcel = True
        ElseIf strEXE = "EXCEL.EXE" Then
            IsRunningInHostedProcessOtherThanExcel = False
        Else
            'probably best to assume true.
            IsRunningInHostedProcessOtherThanExcel = True
        End If

    End Function


#Region "Windows-API Bits and pieces"

    ''' <summary>
    ''' Handles are declared as 32-bit Integer, and the A aliases select the ANSI versions of these
    ''' calls.
    ''' </summary>
    Private Declare Function FindWindow Lib "USER32" Alias "FindWindowA" (ByVal lpClassName As Integer, ByVal lpWindowName As Integer) As Integer
    Private Declare Function GetParent Lib "USER32" Alias "GetParent" (ByVal hwnd As Integer) As Integer
    Private Declare Function SetParent Lib "USER32" Alias "SetParent" (ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    Private Declare Function GetWindowThreadProcessId Lib "USER32" Alias "GetWindowThreadProcessId" (ByVal hwnd As Integer, ByRef lpdwProcessId As Integer) As Integer
    Private Declare Function GetWindow Lib "USER32" Alias "GetWindow" (ByVal hwnd As Integer, ByVal wCmd As Integer) As Integer
    Private Declare Function LockWindowUpdate Lib "USER32" Alias "LockWindowUpdate" (ByVal hwndLock As Integer) As Integer
    Private Declare Function GetDesktopWindow Lib "USER32" Alias "GetDesktopWindow" () As Integer
    Private Declare Function DestroyWindow Lib "USER32" (ByVal hwnd As Integer) As Integer
    Private Declare Function TerminateProcess Lib "KERNEL32" (ByVal hProcess As Integer, ByVal uExitCode As Integer) As Integer
    Private Declare Function GetCurrentProcess Lib "KERNEL32" () As Integer
    Private Declare Function Putfocus Lib "USER32" Alias "SetFocus" (ByVal hwnd As Integer) As Integer
    Private Declare Function GetModuleFileName Lib "KERNEL32" Alias "GetModuleFileNameA" (ByVal hModule As Integer, ByVal lpFileName As String, ByVal nSize As Integer) As Integer
    Private Declare Function GetModuleHandle Lib "KERNEL32" Alias "GetModuleHandleA" (ByVal lpModuleName As String) As Integer
    ''' <summary>
    ''' Passed to GetWindow to step to the next window in Z-order.
    ''' </summary>
    Private Const GW_HWNDNEXT As Short = 2
    Private mWnd As Integer

#End Region


    Public Function GetAppFilename() As String
        Dim lpPath As Integer
        Dim hModule As Integer
        Dim lhWnd As Integer
        ' A 5000-character buffer receives the path; GetModuleFileName writes into it and pads
        ' with nulls.
        Dim lpFilename As New VB6.FixedLengthString(5000)

        lpPath = GetCurrentProcess()

        lhWnd = InstanceToWnd(lpPath)

        hModule = lhWnd

        GetModuleFileName(hModule, lpFilename.Value, Len(lpFilename.Value))

        ' Appending Chr(0) makes sure InStr finds a terminator even if the buffer holds no null,
        ' so the path is cut at the first null, for example "C:\X\EXCEL.EXE" with nothing after
        ' it.
        GetAppFilename = Left(lpFilename.Value, InStr(lpFilename.Value & Chr(0), Chr(0)) - 1)

    End Function

    Public Function HostProcessEXEName() As String
        ' Only the file name part is kept, for example "EXCEL.EXE" from "C:\Program
        ' Files\EXCEL.EXE".
        HostProcessEXEName = modExcel64BitChecks.StripFileFromPath(modExcel64BitChecks.GetAppFilename)
    End Function

    Public Function StripFileFromPath(ByVal FullPath As String) As String

        Dim Bits As Object
        Bits = Split(FullPath, "\")

        If IsArray(Bits) Then
            If UBound(Bits) >= 0 Then
                ' The last element of the split on "\" is the file name; if UBound is below zero
                ' no value is assigned and the function returns Nothing.
                StripFileFromPath = Bits(UBound(Bits))
            End If
        End If

    End Function


    Public Function InstanceToWnd(ByVal target_pid As Integer) As Integer
        Dim wnd_pid As Integer
        Dim retval As Integer

        Dim next_wnd As Integer
        next_wnd = retval
        ' Walks windows through GW_HWNDNEXT and considers only those with no parent, meaning
        ' top-level windows.
        Do While next_wnd <> 0
            ' See if this window has the correct parent.
            If GetParent(next_wnd) = 0 Then
                ' See if this window belongs to the target pid.
                retval = GetWindowThreadProcessId(next_wnd, wnd_pid)
                ' The first top-level window whose owning process id equals target_pid is
                ' returned; if none matches, the function returns 0.
                If wnd_pid = target_pid Then
                    ' This window looks good. Return it.

                    InstanceToWnd = next_wnd
                    Exit Function
                End If
            End If

            ' Get the next window
            next_wnd = GetWindow(next_wnd, GW_HWNDNEXT)
        Loop
    End Function
End Module
