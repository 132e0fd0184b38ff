''' <summary>
''' Exposes CAB expansion through two public entry points that both forward to Uncompress; the plain
''' one passes an empty redirection file, and the property always reports redirection as available.
''' </summary>
Public Class PLExpand
    Public Function ExpandCAB(ByVal ExpandEXE As String, ByVal CABFile As String, ByVal DestFile As String, Optional ByVal ExpandAllIfMultiFileCAB As Boolean = False) As Boolean
        Return Uncompress(ExpandEXE, CABFile, DestFile, ExpandAllIfMultiFileCAB, "")
    End Function

    Public ReadOnly Property SupportsOutputRedirection() As Boolean
        Get
            Return True
        End Get
    End Property
    Public Function ExpandCABWithRedirection(ByVal ExpandEXE As String, ByVal CABFile As String, ByVal DestFile As String, Optional ByVal ExpandAllIfMultiFileCAB As Boolean = False, Optional ByVal OutputRedirectionFile As String = "") As Boolean
        ' Leaving OutputRedirectionFile empty makes this call identical to ExpandCAB.
        Return Uncompress(ExpandEXE, CABFile, DestFile, ExpandAllIfMultiFileCAB, OutputRedirectionFile)
    End Function


End Class
