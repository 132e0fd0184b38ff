' Converts drawing icons for display. ToImage turns an Icon into a Bitmap and passes Nothing
' through. IconToPicture looks up an embedded resource, keeps it only if it is exactly an Icon,
' and converts it to a COM StdPicture through IconConverter.
Imports BICore
Imports System.Drawing

Namespace Global.UpgradeHelpers
Public Module System_Drawing_Icon
    Public Function ToImage(ByVal instance As Icon) As Image
        If instance Is Nothing Then
            Return Nothing
        Else
            Return instance.ToBitmap()
        End If
    End Function


    Public Function IconToPicture(ByVal key As String) As stdole.StdPicture
        Dim Res As stdole.StdPicture
        Dim objToDispose As Object = Nothing
        Res = Nothing
        Try
            ' The resource name is "ico" plus the upper-cased key, so "save" looks up "icoSAVE". A
            ' Nothing key throws here, and the Catch turns that into a Nothing result.
            objToDispose = Global.BICore.My.Resources.ResourceManager.GetObject("ico" + key.ToUpper)
            ' The exact type comparison turns away any resource that is not an Icon.
            If objToDispose IsNot Nothing AndAlso objToDispose.[GetType]() Is GetType(Icon) Then
                Res = CType(IconConverter.GetIPictureDispFromImage(DirectCast(objToDispose, Icon)), stdole.StdPicture)
                Return Res
            End If
        Catch ex As Exception

        Finally

            ' Finally still runs after the Return above, so the loaded resource is disposed
            ' whether or not the conversion succeeded.
            If objToDispose IsNot Nothing AndAlso TypeOf objToDispose Is IDisposable Then
                DirectCast(objToDispose, IDisposable).Dispose()
            End If

        End Try
        Return Res
    End Function
End Module


End Namespace
