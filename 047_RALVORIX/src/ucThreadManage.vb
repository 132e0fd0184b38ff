' Runs a custom method on BackgroundWorker threads and records each outcome as a child node in a
' thread tree. DoWork expects e.Argument to be an object array: item 0 is the IACustomMethods
' target, item 2 is passed to ExecMethod, and item 3 is the TreeNode returned as the result. Error
' text is stored per worker under a lock, then taken out by RunWorkerCompleted, which adds a
' Success or Fail child.
Imports System.ComponentModel
Imports System.Collections.Generic

Public Class ucThreadManage

    Public Event ErrorOccurred(ByVal Err As String, ByRef NodeThread As TreeNode)

    Private mobjParent As Control 'Parent form
    ''' <summary>
    ''' Keyed by the worker passed as sender; an empty string marks success.
    ''' </summary>
    Private ReadOnly mobjErrors As New Dictionary(Of Object, String) 'Error message per worker

    Public Sub BackgroundWorker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs)

        Dim parms() As Object

        parms = CType(e.Argument, Object())
        Dim strError As String = ""

        Dim mobjISender As ALLIB.IACustomMethods

        mobjISender = CType(parms(0), ALLIB.IACustomMethods)

        System.Threading.Thread.Sleep(10)

        Try
            mobjISender.ExecMethod(parms(2))
            e.Result = parms(3)
        Catch ex As Exception
            strError = ex.Message
        Finally
            ' Exceptions are caught here, so the worker reports no Error and the completed handler
            ' can read e.Result safely.
            e.Result = parms(3)
            SyncLock mobjErrors
                mobjErrors(sender) = strError
            End SyncLock
        End Try


    End Sub

    Public Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)

        Dim mobjThreadNode As TreeNode
        Dim mobjNewNode As TreeNode

        mobjThreadNode = CType(e.Result, TreeNode)

        Dim strError As String = Nothing
        SyncLock mobjErrors
            ' When no entry exists, strError stays Nothing and the run counts as completed.
            If mobjErrors.TryGetValue(sender, strError) Then mobjErrors.Remove(sender)
        End SyncLock

        If String.IsNullOrEmpty(strError) Then
            mobjNewNode = mobjThreadNode.Nodes.Add("Completed")
            mobjThreadNode.Expand()
            mobjNewNode.ImageKey = "Success"
        Else
            mobjNewNode = mobjThreadNode.Nodes.Add(strError)
            mobjThreadNode.Expand()
            mobjNewNode.ImageKey = "Fail"
        End If

    End Sub

    Public Sub BackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs)
    End Sub
    Public ReadOnly Property Tree() As TreeView
        Get
            Tree = tvwThreads
        End Get
    End Property

End Class
