' Declares Win32 entry points for querying the logged-on workstation user and copying memory, plus
' a structure matching the level-1 user-info layout. It also provides a helper that reads a
' null-terminated UTF-16 string from an unmanaged address.
Imports System.Runtime.InteropServices

Module modNTDomain

    ''' <summary>
    ''' Level 1 fills bufptr with an address whose layout matches WKSTA_USER_INFO_1.
    ''' </summary>
    <DllImport("netapi32.dll", EntryPoint:="NetWkstaUserGetInfo", CallingConvention:=CallingConvention.StdCall)>
    Private Function apiWkStationUser(ByVal reserved As IntPtr, ByVal level As UInteger, ByRef bufptr As IntPtr) As UInteger
    End Function
    <DllImport("kernel32.dll", EntryPoint:="lstrlenW")>
    Private Function apiStrLenFromPtr(<[In], MarshalAs(UnmanagedType.LPWStr)> ByVal lpString As String) As Integer
    End Function
    Private Declare Auto Sub sapiCopyMemory Lib "Ntdll.dll" Alias "RtlMoveMemory" (ByVal hpvDest As IntPtr, ByVal hpvSource As IntPtr, ByVal cbCopy As Integer)

    ''' <summary>
    ''' Field order must follow the native structure; each field is a pointer to a wide string,
    ''' marshaled as String.
    ''' </summary>
    Private Structure WKSTA_USER_INFO_1
        <MarshalAs(UnmanagedType.LPWStr)>
        Public wkui1_username As String
        <MarshalAs(UnmanagedType.LPWStr)>
        Public wkui1_logon_domain As String
        <MarshalAs(UnmanagedType.LPWStr)>
        Public wkui1_oth_domains As String
        <MarshalAs(UnmanagedType.LPWStr)>
        Public wkui1_logon_server As String
    End Structure

    ''' <summary>
    ''' PtrToStringUni reads up to the terminating null, and those bytes are copied and decoded. An
    ''' empty string leaves the result as Nothing.
    ''' </summary>
    Private Function fStringFromPtr(ByRef lngPtr As Integer) As String
        Dim intBufferLen As Integer
        Dim abytBuffer() As Byte

        ' The length counts UTF-16 characters, so the byte count is double, e.g. 5 characters give
        ' 10 bytes.
        intBufferLen = Len(Marshal.PtrToStringUni(New IntPtr(lngPtr))) * 2
        If intBufferLen > 0 Then
            ReDim abytBuffer(intBufferLen - 1)
            Marshal.Copy(New IntPtr(lngPtr), abytBuffer, 0, intBufferLen)

            fStringFromPtr = System.Text.Encoding.Unicode.GetString(abytBuffer)
        End If

    End Function

End Module
