Option Strict Off
Option Explicit On

Imports Microsoft.Office
Imports Microsoft.Office.Interop
Imports System.Windows.Forms
Imports System.IO
Imports ValmeVex.ExcelFunctions

''' <summary>
''' Module for common UI functions
''' </summary>
Friend Module modCommon

    ''' <summary>
    ''' Ensures exactly one trailing backslash so a file name can be appended directly. For example,
    ''' "C:\Rules" becomes "C:\Rules\". Null or empty input is returned unchanged.
    ''' </summary>
    Public Function WrapPath(ByVal path As String) As String

        If String.IsNullOrEmpty(path) Then Return path

        Dim tmpPath As String = path
        If tmpPath.EndsWith("\") = False Then tmpPath += "\"
        Return tmpPath

    End Function

    ''' <summary>
    ''' Returns a new font half a point smaller, always Regular. For example, 9pt gives 8.5pt.
    ''' </summary>
    Public Function GetSmallerGridFont(ByVal font As System.Drawing.Font) As System.Drawing.Font
        Return New System.Drawing.Font(font.FontFamily, CSng(font.Size - 0.5), Drawing.FontStyle.Regular, Drawing.GraphicsUnit.Point)
    End Function

    ' Display "unexpected error" message.
    Public Sub ucErrorHandler(ByVal message As String)
        ' The caption is the localised unexpected-error title, and the message is shown as passed.
        MessageBox.Show(message, GetResValue("WINUIREPTREE_ERRMSG_UNEXPECTEDERR", "An unexpected error has occurred"), _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    ' Display unexpected error message.
    Public Sub ucErrorHandler(ByVal header As String, ByVal message As String)
        MessageBox.Show(message, header, _
            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
    End Sub

    Public Sub ucAppInfo(ByVal header As String, _
        ByVal message As String)
        MessageBox.Show(message, header, _
            MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Public Sub AssignBitmapToFormIcon(ByVal bmp As Drawing.Bitmap, ByRef theForm As Form)

        ' In order to assign a bitmap to the window's icon the bitmap
        ' must first be converted to an icon.
        Dim hIcon As IntPtr = bmp.GetHicon
        Dim bmpIcon As Icon = Icon.FromHandle(hIcon)

        ' Assign the bitmap icon to the window.
        theForm.Icon = CType(bmpIcon.Clone(), Icon)
        bmpIcon.Dispose()
        bmpIcon = Nothing
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
    End Sub

End Module
