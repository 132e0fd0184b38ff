' A dialog that lists candidate file updates as checkable rows. Callers fill it through AddFile,
' which fills the columns, picks an icon and pre-checks rows that look newer. The user then
' presses OK or Cancel, which sets Cancelled and only hides the form. While the form is hidden,
' the caller can still read SelectedKeys to get the chosen file names and update sizes.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Namespace PLSERIAL
Friend Class frmUpdates
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' True after Cancel, False after OK; because the form is hidden rather than closed, the value
	''' stays readable.
	''' </summary>
	Public Cancelled As Boolean
	
	
	''' <summary>
	''' Gap in twips between the list, the buttons and the form edges.
	''' </summary>
	Const CONTROL_GAP As Short = 50
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Cancelled = True
        Me.Hide()
    End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		Cancelled = False
		Me.Hide()
	End Sub
	
	Private Sub frmUpdates_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		With lstUpdates.Columns
			.Add("Name")
			.Add("Curr Version")
			.Add("Update Version")
			.Add("File Size (bytes)")
			.Add("Description")
		End With
		' Widens the second column to 1.5 times its default width, converting to twips and back.
		lstUpdates.Columns.Item(1).Width = VB6.TwipsToPixelsX(1.5 * VB6.PixelsToTwipsX(lstUpdates.Columns.Item(1).Width))
	End Sub
	
	''' <summary>
	''' CurrBinSize is never shown; it only feeds ShouldDownload, and the size column shows
	''' UpdateBinSize.
	''' </summary>
	Public Sub AddFile(ByVal FileName As String, Optional ByRef CurrVersion As String = "", Optional ByRef UpdateVersion As String = "", Optional ByRef CurrBinSize As String = "", Optional ByRef UpdateBinSize As String = "", Optional ByRef Description As String = "")
		Dim tmpItem As System.Windows.Forms.ListViewItem
		With lstUpdates.Items
			' Key and text are both FileName, so the item's Name, which SelectedKeys reads back,
			' is the file name.
			tmpItem = .Add(FileName, FileName, "")
			If tmpItem.SubItems.Count > 1 Then
				tmpItem.SubItems.Item(1).Text = CurrVersion
			Else
				tmpItem.SubItems.Insert(1, New ListViewItem.ListViewSubItem(Nothing, CurrVersion))
			End If
			If tmpItem.SubItems.Count > 2 Then
				tmpItem.SubItems.Item(2).Text = UpdateVersion
			Else
				tmpItem.SubItems.Insert(2, New ListViewItem.ListViewSubItem(Nothing, UpdateVersion))
			End If
			If tmpItem.SubItems.Count > 3 Then
				tmpItem.SubItems.Item(3).Text = UpdateBinSize
			Else
				tmpItem.SubItems.Insert(3, New ListViewItem.ListViewSubItem(Nothing, UpdateBinSize))
			End If
			If tmpItem.SubItems.Count > 4 Then
				tmpItem.SubItems.Item(4).Text = Description
			Else
				tmpItem.SubItems.Insert(4, New ListViewItem.ListViewSubItem(Nothing, Description))
			End If
			' Any failure while setting the icon is skipped, and the item falls back to "Missing",
			' e.g. "setup.dll" tries ".DLL" and gets "Missing" if that key is absent.
			On Error Resume Next
			If UCase(FileName) = "EVDAVIA.EXE" Then
				tmpItem.ImageKey = "EVDAVIA.EXE"
			Else
				tmpItem.ImageKey = UCase(VB.Right(FileName, 4))
			End If
			If Err.Number <> 0 OrElse tmpItem.ImageList Is Nothing OrElse Not tmpItem.ImageList.Images.ContainsKey(tmpItem.ImageKey) Then
				tmpItem.ImageKey = "Missing"
			End If
			tmpItem.Checked = ShouldDownload(CurrVersion, UpdateVersion, CurrBinSize, UpdateBinSize)
			tmpItem.ToolTipText = Description
		End With
	End Sub
	
	''' <summary>
	''' Returns a 2-D Object array where column n holds a name at (1, n) and an update size at (2,
	''' n); index 0 is unused. Checked rows and any README.TXT row are included, and the result is
	''' Nothing when none match. Rows go in the last dimension because ReDim Preserve can only grow
	''' that one.
	''' </summary>
	Public ReadOnly Property SelectedKeys() As Object
		Get
			Dim tmpArray As Object
			Dim tmpCount As Integer
			
			With lstUpdates.Items
				For tmpCount = 0 To .Count - 1
					If .Item(tmpCount).Checked Or UCase(.Item(tmpCount).Text) = "README.TXT" Then
						If IsArray(tmpArray) Then
							ReDim Preserve tmpArray(2, UBound(tmpArray, 2) + 1)
						Else
							ReDim tmpArray(2, 1)
						End If
						tmpArray(1, UBound(tmpArray, 2)) = .Item(tmpCount).Name
						tmpArray(2, UBound(tmpArray, 2)) = .Item(tmpCount).SubItems.Item(3).Text
					End If
				Next    
			End With
			SelectedKeys = tmpArray
		End Get
    End Property

    ''' <summary>
    ''' Without an update version, any difference in the size strings triggers a download; otherwise
    ''' the versions are compared as strings, e.g. "2.1" &gt; "2.0" is True.
    ''' </summary>
    Private ReadOnly Property ShouldDownload(ByVal VerSource As String, ByVal VerTarg As String, ByVal FileSizeSource As String, ByVal FileSizeTarget As String) As Boolean
        Get
            Dim RetVal As Boolean = False
            If VerTarg = "" Then
                RetVal = FileSizeSource <> FileSizeTarget
            Else
                RetVal = VerTarg > VerSource
            End If
            ShouldDownload = RetVal
        End Get
	End Property
	
	Private Sub frmUpdates_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
		' Errors are skipped so the remaining layout steps still run.
		On Error Resume Next
		With lstUpdates
			.Width = Me.ClientRectangle.Width
			' The list takes the client height minus the button height and two gaps; e.g. 3000
			' twips with 375-twip buttons gives 2525, and the buttons' top is 2575.
			.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(cmdOK.Height) - CONTROL_GAP * 2)
			cmdOK.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(cmdOK.Height) - CONTROL_GAP)
			cmdCancel.Top = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.ClientRectangle.Height) - VB6.PixelsToTwipsY(cmdOK.Height) - CONTROL_GAP)
			' Both buttons use cmdOK's width: OK sits left of Cancel, and Cancel ends one gap from
			' the right edge.
			cmdOK.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - 2 * VB6.PixelsToTwipsX(cmdOK.Width) - 2 * CONTROL_GAP)
			cmdCancel.Left = VB6.TwipsToPixelsX(VB6.PixelsToTwipsX(Me.ClientRectangle.Width) - VB6.PixelsToTwipsX(cmdOK.Width) - CONTROL_GAP)
		End With
	End Sub
End Class
End Namespace
