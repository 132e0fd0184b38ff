Option Strict Off
Option Explicit On

''' <summary>
''' Removes items from a window's control box (system menu): close, maximise, minimise.
''' </summary>
Friend Module modControlBox

    Public Enum eControlBoxItems
        SC_SIZE = &HF000
        SC_MOVE = &HF010
        SC_MINIMIZE = &HF020
        SC_MAXIMIZE = &HF030
        SC_CLOSE = &HF060
        SC_RESTORE = &HF120
    End Enum

    Private Const MF_BYCOMMAND As Integer = &H0

    Private Declare Function GetSystemMenu Lib "user32" (ByVal hWnd As Integer, ByVal bRevert As Integer) As Integer
    Private Declare Function RemoveMenu Lib "user32" (ByVal hMenu As Integer, ByVal nPosition As Integer, ByVal wFlags As Integer) As Integer
    Private Declare Function DrawMenuBar Lib "user32" (ByVal hWnd As Integer) As Integer

    Public Sub HideControlBoxMenu(ByVal hWnd As Integer, ByVal Item As eControlBoxItems)
        Dim hMenu As Integer
        ' Where user32 has no system menu the control box is left as it is.
        Try
            hMenu = GetSystemMenu(hWnd, 0)
        Catch ex As EntryPointNotFoundException
        End Try
        If hMenu <> 0 Then
            RemoveMenu(hMenu, Item, MF_BYCOMMAND)
            DrawMenuBar(hWnd)
        End If
    End Sub

End Module
