''' <summary>
''' Wraps COM objects created by their ProgIDs. A server object is connected, asked to create or
''' drop a named database, and then disconnected. A tool object returns the database list for a
''' server.
''' </summary>
Module modPVDB

    Public Const CONNECTION_PROBLEM As Long = &HBB9F6642
    Public Const CLSID_PVDB_TOOL As String = "__PVDB_TOOL"

    Public Function GetSAASPVSBDBName() As String
        GetSAASPVSBDBName = "ALCRAASPVDB"
    End Function

    ''' <summary>
    ''' Errors from CreateDBName reach the caller, and DisConnect runs after a successful Connect either way.
    ''' </summary>
    Public Sub TryCreateSAASPVDB(ByVal DDFPath As String, ByVal DATPath As String, ByVal PVSDBName As String)
        Dim MyVar As Object = CreateObject("ALPVSSRV.CPVSServer")
        MyVar.Connect()
        Try

            Call MyVar.CreateDBName(PVSDBName, DDFPath, DATPath)

        Finally
            MyVar.DisConnect()
        End Try
        MyVar = Nothing
    End Sub


    ''' <summary>
    ''' Errors from DropDBName are swallowed, so DisConnect still runs; errors from CreateObject or
    ''' Connect reach the caller.
    ''' </summary>
    Public Sub TryDropSAASPVDB(ByVal PVSDBName As String)
        Dim MyVar As Object = CreateObject("ALPVSSRV.CPVSServer")
        MyVar.Connect()
        Try

            Call MyVar.DropDBName(PVSDBName)

        Catch ex As Exception

        End Try
        MyVar.DisConnect()
        MyVar = Nothing
    End Sub

    Public Function UserSelectPVDB(ByVal Server As String) As String
        Dim MyTool As Object
        MyTool = CreateObject(CLSID_PVDB_TOOL)
        ' When no tool object is returned, the function returns Nothing.
        If Not MyTool Is Nothing Then
            UserSelectPVDB = MyTool.GetPVDBList(Server)
        End If
    End Function

End Module
