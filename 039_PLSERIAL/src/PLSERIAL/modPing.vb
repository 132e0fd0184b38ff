Imports System.Net
Imports System.Net.NetworkInformation

Namespace PLSERIAL
''' <summary>
''' ICMP echo (ping) helpers for CASPQuery.PingIt.
''' </summary>
Module modPing

    Public Structure ICMP_ECHO_REPLY
        Dim Address As String
        Dim Status As Integer
        Dim RoundTripTime As Integer
        Dim DataSize As Integer
        Dim DataPointer As Integer
        Dim Data As String
    End Structure

    ''' <summary>
    ''' Sockets need no start-up under .NET, so this always succeeds.
    ''' </summary>
    Public Function SocketsInitialize() As Boolean
        Return True
    End Function

    Public Sub SocketsCleanup()
    End Sub

    Public Function GetIPFromHostName(ByVal HostName As String) As String
        Return Dns.GetHostAddresses(HostName)(0).ToString
    End Function

    ''' <summary>
    ''' Sends one echo request carrying Data and fills Reply; returns the status, 0 for success.
    ''' </summary>
    Public Function Ping(ByVal Address As String, ByVal Data As String, ByRef Reply As ICMP_ECHO_REPLY) As Integer
        Dim oReply As PingReply = New System.Net.NetworkInformation.Ping().Send(Address, 5000, System.Text.Encoding.ASCII.GetBytes(Data & ""))
        With Reply
            .Address = If(oReply.Address Is Nothing, Address, oReply.Address.ToString)
            .Status = CInt(oReply.Status)
            .RoundTripTime = CInt(oReply.RoundtripTime)
            .DataSize = If(oReply.Buffer Is Nothing, 0, oReply.Buffer.Length)
            .Data = If(oReply.Buffer Is Nothing, "", System.Text.Encoding.ASCII.GetString(oReply.Buffer)) & vbNullChar
        End With
        Return Reply.Status
    End Function

    Public Function GetStatusCode(ByVal Status As Integer) As String
        Return CType(Status, IPStatus).ToString
    End Function

End Module
End Namespace
