Imports Microsoft.Office.Interop

''' <summary>
''' The numbers 1 to 4 are what the range functions compare against.
''' </summary>
Public Enum eRangeSelectType
    eBlock = 1
    eColumn = 2
    eRow = 3
    eCell = 4
End Enum
Friend Module modExcelProcs

    Private Declare Function FindWindow Lib "User32.dll" Alias "FindWindowA" ( _
    ByVal lpClassName As String, _
    ByVal lpWindowName As String) As Integer
    Public Declare Function SetParent Lib "User32.dll" Alias "SetParent" _
    (ByVal hWndChild As Integer, _
    ByVal hWndNewParent As Integer) As Integer


    Public Declare Function SetWindowPos Lib "user32.dll" (ByVal hWnd As IntPtr, _
    ByVal hWndInsertAfter As IntPtr, ByVal X As Integer, ByVal Y As Integer, _
    ByVal cx As Integer, ByVal cy As Integer, ByVal uFlags As SetWindowPosFlags) _
    As Boolean

    ''' <summary>
    ''' Values combine with Or. SWP_DRAWFRAME and SWP_FRAMECHANGED share 32, so a combined value
    ''' cannot tell them apart.
    ''' </summary>
    <Flags()> _
    Public Enum SetWindowPosFlags As UInteger
        ''' <summary>If the calling thread and the thread that owns the window are attached to different input queues, 
        ''' the system posts the request to the thread that owns the window. This prevents the calling thread from 
        ''' blocking its execution while other threads process the request.</summary>
        ''' <remarks>SWP_ASYNCWINDOWPOS</remarks>
        SWP_ASYNCWINDOWPOS = 16384
        ''' <summary>Prevents generation of the WM_SYNCPAINT message.</summary>
        ''' <remarks>SWP_DEFERERASE</remarks>
        SWP_DEFERERASE = 8192
        ''' <summary>Draws a frame (defined in the window's class description) around the window.</summary>
        ''' <remarks>SWP_DRAWFRAME</remarks>
        SWP_DRAWFRAME = 32
        ''' <summary>Applies new frame styles set using the SetWindowLong function. Sends a WM_NCCALCSIZE message to 
        ''' the window, even if the window's size is not being changed. If this flag is not specified, WM_NCCALCSIZE 
        ''' is sent only when the window's size is being changed.</summary>
        ''' <remarks>SWP_FRAMECHANGED</remarks>
        SWP_FRAMECHANGED = 32
        ''' <summary>Hides the window.</summary>
        ''' <remarks>SWP_HIDEWINDOW</remarks>
        SWP_HIDEWINDOW = 128
        ''' <summary>Does not activate the window. If this flag is not set, the window is activated and moved to the 
        ''' top of either the topmost or non-topmost group (depending on the setting of the hWndInsertAfter 
        ''' parameter).</summary>
        ''' <remarks>SWP_NOACTIVATE</remarks>
        SWP_NOACTIVATE = 16
        ''' <summary>Discards the entire contents of the client area. If this flag is not specified, the valid 
        ''' contents of the client area are saved and copied back into the client area after the window is sized or 
        ''' repositioned.</summary>
        ''' <remarks>SWP_NOCOPYBITS</remarks>
        SWP_NOCOPYBITS = 256
        ''' <summary>Retains the current position (ignores X and Y parameters).</summary>
        ''' <remarks>SWP_NOMOVE</remarks>
        SWP_NOMOVE = 2
        ''' <summary>Does not change the owner window's position in the Z order.</summary>
        ''' <remarks>SWP_NOOWNERZORDER</remarks>
        SWP_NOOWNERZORDER = 512
        ''' <summary>Does not redraw changes. If this flag is set, no repainting of any kind occurs. This applies to 
        ''' the client area, the nonclient area (including the title bar and scroll bars), and any part of the parent 
        ''' window uncovered as a result of the window being moved. When this flag is set, the application must 
        ''' explicitly invalidate or redraw any parts of the window and parent window that need redrawing.</summary>
        ''' <remarks>SWP_NOREDRAW</remarks>
        SWP_NOREDRAW = 8
        ''' <summary>Same as the SWP_NOOWNERZORDER flag.</summary>
        ''' <remarks>SWP_NOREPOSITION</remarks>
        SWP_NOREPOSITION = 512
        ''' <summary>Prevents the window from receiving the WM_WINDOWPOSCHANGING message.</summary>
        ''' <remarks>SWP_NOSENDCHANGING</remarks>
        SWP_NOSENDCHANGING = 1024
        ''' <summary>Retains the current size (ignores the cx and cy parameters).</summary>
        ''' <remarks>SWP_NOSIZE</remarks>
        SWP_NOSIZE = 1
        ''' <summary>Retains the current Z order (ignores the hWndInsertAfter parameter).</summary>
        ''' <remarks>SWP_NOZORDER</remarks>
        SWP_NOZORDER = 4
        ''' <summary>Displays the window.</summary>
        ''' <remarks>SWP_SHOWWINDOW</remarks>
        SWP_SHOWWINDOW = 64
    End Enum

    ''' <summary>
    ''' These are passed as hWndInsertAfter, which takes an IntPtr, so wrap them with New
    ''' IntPtr(value).
    ''' </summary>
    Public Enum SpecialWindowHandles
        ''' <summary>
        ''' Places the window at the top of the Z order.
        ''' </summary>
        HWND_TOP = 0
        ''' <summary>
        ''' Places the window at the bottom of the Z order. If the hWnd parameter identifies a topmost window, the 
        ''' window loses its topmost status and is placed at the bottom of all other windows.
        ''' </summary>
        HWND_BOTTOM = 1
        ''' <summary>
        ''' Places the window above all non-topmost windows. The window maintains its topmost position even when it 
        ''' is deactivated.
        ''' </summary>
        HWND_TOPMOST = -1
        ''' <summary>
        ''' Places the window above all non-topmost windows (that is, behind all topmost windows). This flag has no 
        ''' effect if the window is already a non-topmost window.
        ''' </summary>
        HWND_NOTOPMOST = -2
    End Enum

    Public Function GetTypedRange(ByVal Source As Excel.Range, ByVal eRangeType As eRangeSelectType) As Excel.Range
        ' The four checks are independent; a value outside 1 to 4 matches none, and the function
        ' returns Nothing.
        If eRangeType = eRangeSelectType.eBlock Then GetTypedRange = Source
        If eRangeType = eRangeSelectType.eCell Then GetTypedRange = Source.Cells.Item(1, 1)
        If eRangeType = eRangeSelectType.eColumn Then GetTypedRange = Source.Columns.Item(1).EntireColumn
        If eRangeType = eRangeSelectType.eRow Then GetTypedRange = Source.Rows.Item(1).EntireRow
    End Function

    Public Function GetTypedRangeAddress(ByVal Source As Excel.Range, ByVal eRangeType As eRangeSelectType, Optional ByVal ReturnFriendlyName As String = "True") As String
        ' Stays Nothing when eRangeType is not one of the four enum values.
        Dim sValue As String
        If eRangeType = eRangeSelectType.eBlock Then sValue = Source.Address
        If eRangeType = eRangeSelectType.eCell Then sValue = Source.Cells.Item(1, 1).Address
        If eRangeType = eRangeSelectType.eColumn Then
            ' ReturnFriendlyName is converted from String to Boolean, so it must hold text such as
            ' "True" or "False"; other text throws InvalidCastException.
            If UCase(ReturnFriendlyName) Then
                sValue = Source.Columns.Item(1).EntireColumn.Address
                Dim pos As Integer = InStr(sValue, ":")
                ' A whole-column address has the form "$C:$C", so the colon is at 3, Left keeps
                ' "$C" and removing "$" leaves "C".
                sValue = Left(sValue, pos - 1)
                sValue = Replace(sValue, "$", "")
            Else
                sValue = Source.Columns.Item(1).EntireColumn.Address
            End If
        End If
        If eRangeType = eRangeSelectType.eRow Then
            If UCase(ReturnFriendlyName) Then
                ' The short form of a row is only its number, e.g. "5" for row 5, with no column
                ' part.
                sValue = Source.Rows.Item(1).EntireRow.Row
            Else
                sValue = Source.Rows.Item(1).EntireRow.Address
            End If
        End If
        Return sValue
    End Function
    ' take any form and reparent it into Excel window system
    ' change form style to no-caption before calling this sub
    Public Sub PutFormIntoExcel( _
        ByVal HWND As Integer, _
        ByRef ExelBook As Excel.Workbook)
        Dim ExelHWND As Integer, WndName As String

        ' Without a workbook there is no application to find a window for, so only a message is
        ' shown and no reparenting happens.
        If Not ExelBook Is Nothing Then

            ' ask xl for main hwnd
            WndName = "XLMAIN"

            With ExelBook.Application
                ' get xl hWnd
                ExelHWND = FindWindow(WndName, .Caption)
            End With

            ' putit into xl windows system
            Call SetParent(HWND, ExelHWND)

        Else
            MsgBox(modLangResource.GetResValue("MSGBOX_BOOKNOTSET_MSG", "Book not set"))
        End If
    End Sub

    Public Sub CentraliseForm(ByVal frm As System.Windows.Forms.Form, ByVal app As Excel.Application)
        With frm

            ' Centre of the application minus half the form, e.g. Left 100 and Width 800 with a
            ' form 200 wide gives 100 + 400 - 100 = 400.
            .Left = (app.Left + (0.5 * app.Width)) - (0.5 * .Width)
            .Top = (app.Top + (0.5 * app.Height)) - (0.5 * .Height)

            ' Show is modeless and returns at once, after the position has been set.
            .Show()


        End With
    End Sub
End Module
