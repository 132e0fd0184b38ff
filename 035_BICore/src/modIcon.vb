' Loads a named icon resource from the application's own module at the system's large and small
' icon sizes and gives each to a window through WM_SETICON. SetIcon can also follow the window's
' owner chain to the topmost owner and give it the same icons. Handles are kept as Integer and
' widened to IntPtr at each user32 call.
Imports System.Runtime.InteropServices
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module modIcon
    ''' <summary>
    ''' These are GetSystemMetrics indices for the large icon's width and height, and the two below
    ''' give the small icon's size.
    ''' </summary>
    Private Const SM_CXICON As Short = 11
    Private Const SM_CYICON As Short = 12
    Private Const SM_CXSMICON As Short = 49
    Private Const SM_CYSMICON As Short = 50

    Private Const LR_DEFAULTCOLOR As Integer = &H0
    Private Const LR_MONOCHROME As Integer = &H1
    Private Const LR_COLOR As Integer = &H2
    Private Const LR_COPYRETURNORG As Integer = &H4
    Private Const LR_COPYDELETEORG As Integer = &H8
    Private Const LR_LOADFROMFILE As Integer = &H10
    Private Const LR_LOADTRANSPARENT As Integer = &H20
    Private Const LR_DEFAULTSIZE As Integer = &H40
    Private Const LR_VGACOLOR As Integer = &H80
    Private Const LR_LOADMAP3DCOLORS As Integer = &H1000
    Private Const LR_CREATEDIBSECTION As Integer = &H2000
    Private Const LR_COPYFROMRESOURCE As Integer = &H4000
    ''' <summary>
    ''' LR_SHARED is the only load flag used here; the system owns shared images, so the handles
    ''' from LoadImage are not destroyed here.
    ''' </summary>
    Private Const LR_SHARED As Integer = &H8000

    Private Const IMAGE_ICON As Short = 1

    ''' <summary>
    ''' WM_SETICON takes ICON_SMALL or ICON_BIG in wParam to pick the slot and the icon handle in
    ''' lParam; GW_OWNER makes GetWindow return a window's owner.
    ''' </summary>
    Private Const WM_SETICON As Integer = &H80
    Private Const ICON_SMALL As Short = 0
    Private Const ICON_BIG As Short = 1
    Private Const GW_OWNER As Short = 4

    <DllImport("user32.dll")> _
    Private Function GetSystemMetrics(ByVal nIndex As Integer) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Unicode, EntryPoint:="LoadImageW")> _
    Private Function LoadImageAsString(<[In]()> ByVal hInst As System.IntPtr, <[In](), MarshalAs(UnmanagedType.LPWStr)> _
    ByVal name As String, ByVal type As UInt32, ByVal cx As Integer, ByVal cy As Integer, ByVal fuLoad As UInt32) As System.IntPtr
    End Function

    <DllImport("user32.dll", EntryPoint:="SendMessageW")> Private Function SendMessageLong(<[In]()> ByVal hWnd As System.IntPtr, ByVal Msg As UInt32, <MarshalAs(UnmanagedType.SysUInt)> ByVal wParam As UIntPtr, <MarshalAs(UnmanagedType.SysInt)> ByVal lParam As System.IntPtr) As <MarshalAs(UnmanagedType.SysInt)> System.IntPtr
    End Function

    <DllImport("user32.dll")> Private Function GetWindow(<[In]()> ByVal hWnd As System.IntPtr, ByVal uCmd As UInt32) As System.IntPtr
    End Function

    Public Sub SetIcon(ByVal hWnd As Integer, ByVal sIconResName As String, Optional ByVal bSetAsAppIcon As Boolean = True)
        Dim hAppWnd As Integer
        Dim hWndFind As Integer
        Dim parentWindowHandle As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim hImg As Integer
        If bSetAsAppIcon Then
            hWndFind = hWnd
            hAppWnd = hWndFind
            ' Follows owners until GetWindow returns 0, keeping the last nonzero handle; a window
            ' with no owner leaves hAppWnd equal to hWnd. If hWnd is owned by A and A has no
            ' owner, hAppWnd ends as A.
            Do While hWndFind
                hWndFind = CInt(GetWindow(CType(hWndFind, IntPtr), GW_OWNER))
                If hWndFind Then
                    hAppWnd = hWndFind
                End If
            Loop
        End If

        ' load the Large icon
        iWidth = GetSystemMetrics(SM_CXICON)
        iHeight = GetSystemMetrics(SM_CYICON)
        ' If no resource has this name, LoadImage returns 0, and that 0 is the handle sent below.
        hImg = CInt(LoadImageAsString(VB6.GetHInstance, sIconResName, IMAGE_ICON, iWidth, iHeight, LR_SHARED))

        If bSetAsAppIcon Then

            ' set it as the app icon (for the alt-tab list)
            SendMessageLong(CType(hAppWnd, IntPtr), WM_SETICON, CType(ICON_BIG, UIntPtr), CType(hImg, IntPtr))
        End If

        ' set it as the icon for this window
        SendMessageLong(CType(hWnd, IntPtr), WM_SETICON, CType(ICON_BIG, UIntPtr), CType(hImg, IntPtr))

        ' load the small icon
        iWidth = GetSystemMetrics(SM_CXSMICON)
        iHeight = GetSystemMetrics(SM_CYSMICON)
        ' A second load at the small metric size, so each slot gets an image requested at its own
        ' size.
        hImg = CInt(LoadImageAsString(VB6.GetHInstance, sIconResName, IMAGE_ICON, iWidth, iHeight, LR_SHARED))

        If bSetAsAppIcon Then

            ' set it as the app icon (for the alt-tab list)
            SendMessageLong(CType(hAppWnd, IntPtr), WM_SETICON, CType(ICON_SMALL, UIntPtr), CType(hImg, IntPtr))
        End If

        ' set it as the icon for this window
        SendMessageLong(CType(hWnd, IntPtr), WM_SETICON, CType(ICON_SMALL, UIntPtr), CType(hImg, IntPtr))
    End Sub
End Module
