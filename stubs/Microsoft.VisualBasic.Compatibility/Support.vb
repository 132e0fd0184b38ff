' Stands in for Microsoft.VisualBasic.Compatibility.VB6.Support of the VB6 compatibility library:
' the VB6 helpers that upgraded code calls (twips and user scales, list item data, fonts, default
' and cancel buttons, forms, resources and pictures).
Imports System.Drawing
Imports System.Reflection
Imports System.Resources
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

Namespace VB6

    Public Enum LoadResConstants
        ResBitmap = 0
        ResIcon = 1
        ResCursor = 2
    End Enum

    Public Module Support

        Private mDpiX As Single
        Private mDpiY As Single

        Private Sub ReadDpi()
            If mDpiX > 0 Then Return
            mDpiX = 96 : mDpiY = 96
            Try
                Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                    mDpiX = g.DpiX : mDpiY = g.DpiY
                End Using
            Catch ex As Exception
                ' No display: VB6's 15 twips per pixel.
            End Try
        End Sub

        Private Function TwipsPerPixelX() As Single
            ReadDpi()
            Return 1440.0F / mDpiX
        End Function

        Private Function TwipsPerPixelY() As Single
            ReadDpi()
            Return 1440.0F / mDpiY
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * TwipsPerPixelX()
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * TwipsPerPixelY()
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X / TwipsPerPixelX()
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y / TwipsPerPixelY()
        End Function

        ''' <summary>A height in pixels in a user scale of ScaleHeight units over OriginalHeightInPixels pixels.</summary>
        Public Function FromPixelsUserHeight(ByVal Height As Double, ByVal ScaleHeight As Double, ByVal OriginalHeightInPixels As Integer) As Double
            Return Height * ScaleHeight / OriginalHeightInPixels
        End Function

        ''' <summary>A height in user-scale units back to pixels.</summary>
        Public Function ToPixelsUserHeight(ByVal Height As Double, ByVal ScaleHeight As Double, ByVal OriginalHeightInPixels As Integer) As Double
            Return Height * OriginalHeightInPixels / ScaleHeight
        End Function

        Public Function CopyArray(ByVal SourceArray As Array) As Array
            If SourceArray Is Nothing Then Return Nothing
            Return DirectCast(SourceArray.Clone(), Array)
        End Function

        Public Function FontChangeBold(ByVal CurrentFont As Font, ByVal Bold As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Bold, Bold)
        End Function

        Public Function FontChangeUnderline(ByVal CurrentFont As Font, ByVal Underline As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Underline, Underline)
        End Function

        Private Function FontChangeStyle(ByVal CurrentFont As Font, ByVal Style As FontStyle, ByVal Value As Boolean) As Font
            Dim NewStyle As FontStyle = If(Value, CurrentFont.Style Or Style, CurrentFont.Style And Not Style)
            If NewStyle = CurrentFont.Style Then Return CurrentFont
            Return New Font(CurrentFont, NewStyle)
        End Function

        ' ---- list items -------------------------------------------------------------------------

        Private Function ItemsOf(ByVal List As Control) As IList
            If TypeOf List Is ListBox Then Return DirectCast(List, ListBox).Items
            If TypeOf List Is ComboBox Then Return DirectCast(List, ComboBox).Items
            Throw New ArgumentException("List must be a ListBox or a ComboBox", "List")
        End Function

        Public Function GetItemString(ByVal List As Control, ByVal Index As Integer) As String
            Dim Item As Object = ItemsOf(List)(Index)
            If TypeOf List Is ListControl Then Return DirectCast(List, ListControl).GetItemText(Item)
            Return CStr(Item)
        End Function

        Public Function GetItemData(ByVal List As Control, ByVal Index As Integer) As Integer
            Dim Item As Object = ItemsOf(List)(Index)
            If TypeOf Item Is ListBoxItem Then Return DirectCast(Item, ListBoxItem).ItemData
            Return 0
        End Function

        ''' <summary>Keeps ItemData with the item: a plain item becomes a ListBoxItem showing the same text.</summary>
        Public Sub SetItemData(ByVal List As Control, ByVal Index As Integer, ByVal ItemData As Integer)
            Dim Items As IList = ItemsOf(List)
            Dim Item As Object = Items(Index)
            If TypeOf Item Is ListBoxItem Then
                DirectCast(Item, ListBoxItem).ItemData = ItemData
            Else
                Items(Index) = New ListBoxItem(GetItemString(List, Index), ItemData)
            End If
        End Sub

        ' ---- buttons and forms ------------------------------------------------------------------

        Public Function GetDefault(ByVal Button As Button) As Boolean
            Dim frm As Form = Button.FindForm()
            Return frm IsNot Nothing AndAlso frm.AcceptButton Is Button
        End Function

        Public Sub SetDefault(ByVal Button As Button, ByVal Value As Boolean)
            Dim frm As Form = Button.FindForm()
            If frm Is Nothing Then Return
            If Value Then
                frm.AcceptButton = Button
            ElseIf frm.AcceptButton Is Button Then
                frm.AcceptButton = Nothing
            End If
        End Sub

        Public Sub SetCancel(ByVal Button As Button, ByVal Value As Boolean)
            Dim frm As Form = Button.FindForm()
            If frm Is Nothing Then Return
            If Value Then
                frm.CancelButton = Button
            ElseIf frm.CancelButton Is Button Then
                frm.CancelButton = Nothing
            End If
        End Sub

        ''' <summary>VB6 Form.Show: Modal 1 shows the form as a dialog, 0 modeless; ParentForm owns it.</summary>
        Public Sub ShowForm(ByVal Form As Form, Optional ByVal Modal As Integer = 0, Optional ByVal ParentForm As Object = Nothing)
            Dim Owner As IWin32Window = TryCast(ParentForm, IWin32Window)
            If Modal = 1 Then
                Form.ShowDialog(Owner)
            ElseIf Owner IsNot Nothing Then
                Form.Show(Owner)
            Else
                Form.Show()
            End If
        End Sub

        ' ---- resources and pictures -------------------------------------------------------------

        Public Function GetHInstance() As IntPtr
            Dim asm As [Assembly] = If([Assembly].GetEntryAssembly(), [Assembly].GetCallingAssembly())
            Return Marshal.GetHINSTANCE(asm.GetModules()(0))
        End Function

        ''' <summary>
        ''' Reads the picture ID from the resources of the calling program (its .resources tables);
        ''' raises VB6's error 326 when no resource has that identifier.
        ''' </summary>
        Public Function LoadResPicture(ByVal ID As Object, ByVal resType As LoadResConstants) As Image
            Dim Found As Object = Nothing
            For Each asm As [Assembly] In New [Assembly]() {[Assembly].GetCallingAssembly(), [Assembly].GetEntryAssembly()}
                If asm Is Nothing Then Continue For
                For Each ResName As String In asm.GetManifestResourceNames()
                    If Not ResName.EndsWith(".resources", StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim rm As New ResourceManager(ResName.Substring(0, ResName.Length - 10), asm)
                    Try
                        Found = rm.GetObject(CStr(ID))
                    Catch ex As Exception
                        Found = Nothing
                    End Try
                    If Found IsNot Nothing Then Exit For
                Next
                If Found IsNot Nothing Then Exit For
            Next
            If TypeOf Found Is Icon Then Return DirectCast(Found, Icon).ToBitmap()
            If TypeOf Found Is Image Then Return DirectCast(Found, Image)
            If TypeOf Found Is Byte() Then
                Return Image.FromStream(New IO.MemoryStream(DirectCast(Found, Byte())))
            End If
            Err.Raise(326, , "Resource with identifier '" & CStr(ID) & "' not found")
            Return Nothing
        End Function

        ''' <summary>An OLE picture (or an Image already) as an Image: bitmaps by their handle, icons as bitmaps.</summary>
        Public Function IPictureDispToImage(ByVal objImage As Object) As Image
            If objImage Is Nothing Then Return Nothing
            If TypeOf objImage Is Image Then Return DirectCast(objImage, Image)
            Dim Handle As New IntPtr(CLng(CallByName(objImage, "Handle", CallType.Get)))
            If CInt(CallByName(objImage, "Type", CallType.Get)) = 3 Then
                Return Icon.FromHandle(Handle).ToBitmap()
            End If
            Return Image.FromHbitmap(Handle)
        End Function

    End Module

End Namespace
