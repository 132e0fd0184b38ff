' Path-string helpers for backslash-separated paths, plus a late-bound factory for a COM
' application object.
Option Strict Off
Option Explicit On 

Module General

    Public Function WrapPath(ByVal Path As String)

        ' Adds a backslash only if none ends the path, so "C:\a" and "C:\a\" both give "C:\a\".
        WrapPath = Path & IIf(Right(Path, 1) = "\", "", "\")

    End Function
    Public Function StripFileFromPath(ByVal FullPath As String) As String
        Dim mvarFiles

        ' Keeps the text after the last backslash, so "C:\a\b.txt" gives "b.txt"; input with no
        ' backslash comes back whole.
        mvarFiles = Split(FullPath, "\")

        If IsArray(mvarFiles) Then
            If UBound(mvarFiles) >= 0 Then
                StripFileFromPath = mvarFiles(UBound(mvarFiles))
            End If
        End If
    End Function
    Public Function ObjectEngine()

        ObjectEngine = CreateObject("PLCORE.Application", "")


    End Function
    Public Function StripPathFromFile(ByVal FullPath As String) As String

        Dim lngPos As Long
        Dim mstrFullPath As String

        ' Reversing lets InStr find the last backslash: "C:\a\b.txt" gives "C:\a\" with its
        ' trailing backslash, and input with no backslash gives an empty string.
        mstrFullPath = StrReverse(FullPath)
        lngPos = InStr(mstrFullPath, "\")

        If lngPos > 0 Then

            mstrFullPath = Mid(mstrFullPath, lngPos)
            mstrFullPath = StrReverse(mstrFullPath)

        Else

            mstrFullPath = ""

        End If

        StripPathFromFile = mstrFullPath

    End Function
End Module
