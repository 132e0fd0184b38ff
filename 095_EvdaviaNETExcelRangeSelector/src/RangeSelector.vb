' Shows a range-selection form for an Excel workbook and passes its result on as this class's own
' events. UserSelectRange clears the selection flag, creates the form for the given workbook and
' shows it. The form's SelectionMade sets that flag and is raised again to callers. Its
' UserCancelled is passed on only if no selection came first. ReleaseForm, also reached through
' Dispose, disposes the form and clears the field.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop

Public Class RangeSelector
    Implements IDisposable
    <DllImport("User32.dll", SetLastError:=True, CharSet:=CharSet.Ansi, ExactSpelling:=True)> _
    Public Shared Function SetParent(ByVal hWndChild As Integer, ByVal hWndNewParent As Integer) As Integer
    End Function

    WithEvents frmSelector As frmRangeSelector


    Public Event SelectionMade(ByVal SheetName As String, ByVal RangeName As String, ByVal RangeFriendlyName As String)
    Public Event UserCancelled()

    Dim blnSelectionMade As Boolean
    Public Sub UserSelectRange(ByRef TheBook As Excel.Workbook)
        ' Reset on every call so that a cancel in a new session is reported even if an earlier
        ' session ended in a selection.
        blnSelectionMade = False
        frmSelector = New frmRangeSelector(TheBook)
        ' The caller gets no return value; the outcome arrives only through the SelectionMade or
        ' UserCancelled event.
        frmSelector.Show()

    End Sub

    Private Sub frmSelector_SelectionMade(ByVal SheetName As String, ByVal RangeName As String, ByVal RangeFriendlyName As String) Handles frmSelector.SelectionMade
        ' Set before raising so that any UserCancelled the form raises afterwards is suppressed by
        ' the check in frmSelector_UserCancelled.
        blnSelectionMade = True
        ' Lets pending window messages be processed before callers' handlers run.
        Application.DoEvents()
        RaiseEvent SelectionMade(SheetName, RangeName, RangeFriendlyName)
    End Sub

    Private Sub frmSelector_UserCancelled() Handles frmSelector.UserCancelled
        If blnSelectionMade = False Then
            RaiseEvent UserCancelled()
        End If
    End Sub

    Public Sub ReleaseForm()
        If frmSelector IsNot Nothing Then
            frmSelector.Dispose()
            frmSelector = Nothing
        End If
    End Sub

    '==================
    ' IDisposable
    '==================
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ReleaseForm()
            End If
        End If
        ' Set even when disposing is False, so later calls skip ReleaseForm.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
