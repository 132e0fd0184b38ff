Imports System.Reflection
Imports System.Windows.Forms
Imports System
Imports System.ComponentModel

Module modGUI

    ''' <summary>
    ''' ucThread is Static, so every call adds its node to the same control and returns that same
    ''' instance until it is disposed. Each call still gets its own BackgroundWorker.
    ''' </summary>
    Public Function LaunchOnThread(ByRef CodeObject As Object, ByVal ProcName As String, ByVal Param As String) As ucThreadManage
        Dim objWorker As New BackgroundWorker()
        Static ucThread As New ucThreadManage
        ' Closing the window that held the control disposes it; a new one takes its place.
        If ucThread.IsDisposed Then ucThread = New ucThreadManage
        With ucThread
            .Dock = DockStyle.Fill
            Dim objNode As TreeNode = .tvwThreads.Nodes.Add(Param)
            objNode.ImageKey = "CallItem"

            ' The handlers receive this array as the worker argument, so its order is fixed: code
            ' object, procedure name, parameter, node.
            Dim objArgs() As Object = {CodeObject, ProcName, Param, objNode}

            ' Handlers are attached before RunWorkerAsync so the worker cannot start without them.
            AddHandler objWorker.DoWork, AddressOf .BackgroundWorker_DoWork
            AddHandler objWorker.RunWorkerCompleted, AddressOf .BackgroundWorker_RunWorkerCompleted
            objWorker.RunWorkerAsync(objArgs)

        End With

        Return ucThread

    End Function

    ''' <summary>
    ''' Key allows lookup through the collection's key indexer. SelectedImageKey matches ImageKey so
    ''' the icon does not change on selection.
    ''' </summary>
    Public Function AddTreeNode(ByRef Parent As TreeNodeCollection, _
                                ByVal Key As String, _
                                ByVal Text As String, _
                                ByVal Tag As String, _
                                ByVal ToolTip As String, _
                                ByVal ImageKey As String) As TreeNode

        AddTreeNode = Parent.Add(Key, Text)

        With AddTreeNode

            .Tag = Tag
            .ToolTipText = ToolTip
            .ImageKey = ImageKey
            .SelectedImageKey = ImageKey

        End With

    End Function

End Module
