' Reads the Windows version resource of a file and turns its fixed version block into readable
' public fields. RetrieveVerInfo sizes a buffer with GetFileVersionInfoSize and fills it with
' GetFileVersionInfo. It then asks VerQueryValue for the root block, copies that into a
' VS_FIXEDFILEINFO structure and frees the buffer. Finally it formats versions, flags, target OS
' and file type as strings. Callers run RetrieveVerInfo and then read the fields; a file without
' version data leaves every field except FullFileName as it was.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6

Friend Class LibVersion

    Public Sub RetrieveVerInfo(ByVal FileName As String)
        Me.FullFileName = FileName

        Dim bSuccess As Boolean
        Dim ptrHandle As IntPtr = IntPtr.Zero
        Dim ptrVerInfo As IntPtr
        Dim nVerInfoSize As Integer
        Dim ptrVerBuf As IntPtr
        Dim VerBuf As VS_FIXEDFILEINFO
        Dim VerData As Integer
        Dim dwHandle As Integer = 0

        'Returns 0 if version information is not present. If the function fails, the return value is zero.
        'No version information is present if the file data was created only for annotation and
        'only raw data resources can be specified as input by using a term such as "rawdata="
        'with brcc32.exe's Command Line command, "/fo".

        nVerInfoSize = GetFileVersionInfoSize(Me.FullFileName, ptrHandle)
        ' A size below 1 means no version resource or a failed call; returning here comes before
        ' the allocation, so nothing is left to free.
        If nVerInfoSize < 1 Then Exit Sub

        ' Make memory space
        ptrVerInfo = Marshal.AllocHGlobal(nVerInfoSize)

        ' Do the query
        bSuccess = GetFileVersionInfo(Me.FullFileName, ptrHandle, nVerInfoSize, ptrVerInfo)

        ' The backslash asks for the root block, and ptrVerBuf comes back pointing inside the
        ' ptrVerInfo buffer, so the structure has to be copied out before that buffer is freed.
        bSuccess = VerQueryValue(ptrVerInfo, (New System.Text.StringBuilder("\")), ptrVerBuf, VerData)

        'The VER_FIXEDINFO structure is located at the start of a version-information resource. It contains version information that can be used to determine whether the file is appropriate for your application.
        VerBuf = CType(Marshal.PtrToStructure(ptrVerBuf, GetType(VS_FIXEDFILEINFO)), VS_FIXEDFILEINFO)

        ' free memory
        If ptrVerInfo <> IntPtr.Zero Then
            ' PtrToStructure has already copied the data into VerBuf, so the formatting below does
            ' not read the freed memory.
            Marshal.FreeHGlobal(ptrVerInfo)
            ptrVerInfo = IntPtr.Zero
        End If


        StrucVer = Support.Format(VerBuf.dwStrucVersionh) & "." & Support.Format(VerBuf.dwStrucVersionl)
        FileVer = Support.Format(VerBuf.dwFileVersionMSh) & "." & Support.Format(VerBuf.dwFileVersionMSl) & "." & Support.Format(VerBuf.dwFileVersionLSh) & "." & Support.Format(VerBuf.dwFileVersionLSl)
        ' FileVerInt holds the four file version words 16 bits each, highest first, so it orders
        ' like the version.
        FileVerInt = (CLng(VerBuf.dwFileVersionMSh And &HFFFF) << 48) Or (CLng(VerBuf.dwFileVersionMSl And &HFFFF) << 32) Or (CLng(VerBuf.dwFileVersionLSh And &HFFFF) << 16) Or CLng(VerBuf.dwFileVersionLSl And &HFFFF)
        ProdVer = Support.Format(VerBuf.dwProductVersionMSh) & "." & Support.Format(VerBuf.dwProductVersionMSl) & "." & Support.Format(VerBuf.dwProductVersionLSh) & "." & Support.Format(VerBuf.dwProductVersionLSl)
        ' Major, Minor, Rev1 and Rev2 come from the product version, not the file version, so they
        ' can differ from FileVer.
        Me.Major = CInt(VerBuf.dwProductVersionMSh)
        Me.Minor = CInt(VerBuf.dwProductVersionMSl)
        Me.Rev1 = CInt(VerBuf.dwProductVersionLSh)
        Me.Rev2 = CInt(VerBuf.dwProductVersionLSl)

        ' FileFlags is cleared first and each set flag appends a word with a trailing space, so
        ' debug plus patched gives "Debug Patched "; with no flag set it stays empty.
        FileFlags = ""

        If CBool(VerBuf.dwFileFlags And VS_FF_DEBUG) Then
            FileFlags = "Debug "
        End If

        If CBool(VerBuf.dwFileFlags And VS_FF_PRERELEASE) Then
            FileFlags = FileFlags & "PreRel "
        End If

        If CBool(VerBuf.dwFileFlags And VS_FF_PATCHED) Then
            FileFlags = FileFlags & "Patched "
        End If

        If CBool(VerBuf.dwFileFlags And VS_FF_PRIVATEBUILD) Then
            FileFlags = FileFlags & "Private "
        End If

        If CBool(VerBuf.dwFileFlags And VS_FF_INFOINFERRED) Then
            FileFlags = FileFlags & "Info "
        End If

        If CBool(VerBuf.dwFileFlags And VS_FF_SPECIALBUILD) Then
            FileFlags = FileFlags & "Special "
        End If

        ' Any set bit outside the six named flags appends "Unknown ".
        If CBool(VerBuf.dwFileFlags And Not (VS_FF_DEBUG Or VS_FF_PRERELEASE Or VS_FF_PATCHED Or VS_FF_PRIVATEBUILD Or VS_FF_INFOINFERRED Or VS_FF_SPECIALBUILD)) Then
            FileFlags = FileFlags & "Unknown "
        End If

        ' Only the listed dwFileOS values get a name; every other value becomes "Unknown".
        Select Case VerBuf.dwFileOS
            Case 1
                FileOS = "16-bit Windows"
            Case 4
                FileOS = "32-bit Windows"
            Case 65537
                FileOS = "DOS-Win16"
            Case 65540
                FileOS = "DOS-Win32"
            Case 131074
                FileOS = "OS/2-16 PM-16"
            Case 196611
                FileOS = "OS/2-16 PM-32"
            Case 262148
                FileOS = "NT-Win32"
            Case Else
                FileOS = "Unknown"
        End Select

        Select Case VerBuf.dwFileType
            Case VFT_APP
                FileType = "App"
            Case VFT_DLL
                FileType = "DLL"

            Case VFT_DRV
                FileType = "Driver"
                ' FileSubType is set only for drivers with a listed subtype; for other cases it
                ' keeps the value it had before this call.
                Select Case VerBuf.dwFileSubtype
                    Case VFT2_DRV_PRINTER
                        FileSubType = "Printer drv"
                    Case VFT2_DRV_KEYBOARD
                        FileSubType = "Keyboard drv"
                    Case VFT2_DRV_LANGUAGE
                        FileSubType = "Language drv"
                    Case VFT2_DRV_DISPLAY
                        FileSubType = "Display drv"
                    Case VFT2_DRV_MOUSE
                        FileSubType = "Mouse drv"
                    Case VFT2_DRV_NETWORK
                        FileSubType = "Network drv"
                    Case VFT2_DRV_SYSTEM
                        FileSubType = "System drv"
                    Case VFT2_DRV_INSTALLABLE
                        FileSubType = "Installable"
                    Case VFT2_DRV_SOUND
                        FileSubType = "Sound drv"
                    Case VFT2_DRV_COMM
                        FileSubType = "Comm drv"
                    Case VFT2_UNKNOWN
                        FileSubType = "Unknown"
                End Select
            Case VFT_VXD
                FileType = "VxD"
            Case VFT_STATIC_LIB
                FileType = "Lib"
            Case Else
                FileType = "Unknown"
        End Select

    End Sub

    Public FileName As String
    Public Directory As String
    Public FullFileName As String
    Public StrucVer As String
    Public FileVer As String
    Public ProdVer As String
    Public FileFlags As String
    Public FileOS As String
    Public FileType As String
    Public FileSubType As String
    Public FileVerInt As Long
    Public Major As Integer
    Public Minor As Integer
    Public Rev1 As Integer
    Public Rev2 As Integer

End Class
