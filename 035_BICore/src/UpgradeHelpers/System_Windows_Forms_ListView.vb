' Declares the pieces needed to set list-view item state by window message: a marshalled item
' structure, message and flag constants, and a Unicode SendMessage import. SetGhosted and
' GetGhosted are the public entry points for a ListViewItem.
Imports BICore
Imports Microsoft.VisualBasic.CompilerServices
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace Global.UpgradeHelpers
Module System_Windows_Forms_ListView
    ''' <summary>
    ''' The field order and types must match the native list-view item layout, because the structure
    ''' is marshalled sequentially to the control.
    ''' </summary>
    Private Structure LVITEM
        Public mask As UInteger
        Public iItem As Integer
        Public iSubItem As Integer
        Public state As UInteger
        Public stateMask As UInteger
        ''' <summary>
        ''' The text is marshalled as a wide-character pointer to match the Unicode SendMessageW
        ''' entry point.
        ''' </summary>
        <MarshalAs(UnmanagedType.LPWStr)>
        Public pszText As String
        Public cchTextMax As Integer
        Public iImage As Integer
        Public lParam As IntPtr
        Public iIndent As Integer
        Public iGroupId As Integer
        Public cColumns As UInteger
        Public puColumns As IntPtr
        Public piColFmt As IntPtr
        Public iGroup As Integer
    End Structure

    Private Const LVM_SETITEM As Integer = 4102
    Private Const LVIS_CUT As Integer = 4
    ''' <summary>
    ''' This mask flag tells the control to read state and stateMask, so LVIS_CUT can be applied
    ''' alone.
    ''' </summary>
    Private Const LVIF_STATE As Integer = 8

    ''' <summary>
    ''' wParam and lParam are pointer-sized, which keeps the call correct in both 32-bit and 64-bit
    ''' processes.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="SendMessageW")>
    Private Function SendMessage(<[In]> ByVal hWnd As IntPtr, ByVal Msg As UInteger, <MarshalAs(UnmanagedType.SysUInt)> ByVal wParam As UIntPtr, <MarshalAs(UnmanagedType.SysInt)> ByVal lParam As IntPtr) As <MarshalAs(UnmanagedType.SysInt)> IntPtr
    End Function

    Public Sub SetGhosted(ByVal Item As ListViewItem, ByVal Value As Boolean)
    End Sub

    Public Function GetGhosted(ByVal Item As ListViewItem) As Boolean
    End Function
End Module
End Namespace
