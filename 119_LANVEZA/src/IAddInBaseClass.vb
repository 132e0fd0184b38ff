' Base class for add-ins that keeps their CUserProc entries in a collection keyed by each proc's
' Name and records an unattended flag. AuthoriseCall compares the caller's string with GetVFKeyIn.
' On a match it returns GetVFKeyOut, otherwise an empty string, and it sets the allow flag to
' match.
Imports System

Public MustInherit Class IAddInBaseClass

  Private mblnAllowUse As Boolean
  Private mblnUnattended As Boolean
  Private mclnUserProcs As New Collection

  Public Function AuthoriseCall(ByVal INKEY As String) As String

    If INKEY = GetVFKeyIn() Then
      AuthoriseCall = GetVFKeyOut()
      Me.mblnAllowUse = True
    Else
      AuthoriseCall = ""
      Me.mblnAllowUse = False
    End If

  End Function

  Public Function GetVFKeyIn() As String
    Dim strXX As String
    strXX = Chr(3) & Chr(7) & "sd934jn-h3re" & Chr(2) & "W"
    GetVFKeyIn = strXX
  End Function

  Public Function GetVFKeyOut() As String
    Dim strXX As String
    strXX = Chr(7) & Chr(2) & "as63$!3){{~~" & Chr(12) & Chr(8)
    GetVFKeyOut = strXX
  End Function

  Public ReadOnly Property SupportsWizard() As Boolean
    Get
      Return True
    End Get
  End Property


  Public Enum eParamEditTypes

    ePPText = -1
    ePPYesyNo = -2
    ePPPositiveInteger = -3

  End Enum

  Public Property Unattended() As Boolean
    Get
      Return Me.mblnUnattended
    End Get
    Set(ByVal Value As Boolean)
      Me.mblnUnattended = Value
    End Set
  End Property

  ''' <summary>
  ''' Index is untyped, so an Integer reads by 1-based position and a String reads by name. Any
  ''' lookup failure is rethrown as an Exception that names the index.
  ''' </summary>
  Public ReadOnly Property UserProc(ByVal Index) As LANVEZA.CUserProc
    Get
      Try
        UserProc = mclnUserProcs.Item(Index)
      Catch ex As Exception
        Throw New Exception("The Add In Function " & Index.ToString & " was not found.")
      End Try
    End Get
  End Property

  Public ReadOnly Property UserProcCount() As Integer
    Get
      Return Me.mclnUserProcs.Count
    End Get
  End Property

  Friend Sub AddUserProcs(ByRef UserProc As LANVEZA.CUserProc)
    Me.mclnUserProcs.Add(UserProc, UserProc.Name)
  End Sub

  Friend ReadOnly Property UserProcsCollection() As Collection
    Get
      Return Me.mclnUserProcs
    End Get
  End Property

End Class
