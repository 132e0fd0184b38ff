''' <summary>
''' Lets the user pick a database name on a given server, or create a new one. The server's children
''' are loaded into a single-select lookup with an added create-new row. The server object sits in a
''' field only for the duration of the call.
''' </summary>
Public Class CPVDB
    Private oServ As CPVSServer
    Public Sub TestMethod()

    End Sub
    Public Function GetPVDBList(Optional ByRef Server As String = "") As Object
        oServ = New CPVSServer
        Dim NewName As Object

        With oServ
            .ServerName = Server
            .InSnapInMode = False
        End With

        With DirectCast(oServ, IBrowsable)
            .Refresh()
            .Children.Refresh()
            ' Adds a placeholder row with id -1. Its text must match the comparison below exactly,
            ' or the create path never runs.
            .Children.RawData.AddNew(New Object() {"id", "name"}, New Object() {-1, "[Create New Pervasive DB Name]"})
            .Children.RawData.UpdateBatch(ADOR.AffectEnum.adAffectAll)
            ' Sorting on id puts the -1 placeholder ahead of rows with non-negative ids.
            .Children.RawData.Sort = "id"
            Try

            Dim varTemp As Object
            varTemp = modPLGUI.UserSelectMultiple(.Children, False, _
                    enumSelectMode.SS_SINGLE_SELECT_WITH_SELECTFROMLIST, "Select PVS DB Name", _
                    Nothing, Nothing, Nothing, 0, "", New Object() {4000, 3000}, "[Null]", "", _
                    modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, _
                    Nothing, Nothing, False, -1, Nothing)

            If IsArray(varTemp) Then
                NewName = varTemp(LBound(varTemp))
                If NewName = "[Create New Pervasive DB Name]" Then
                    Dim UA As PLLIB.IAddChildren
                    UA = oServ
                    NewName = UA.UserAdd
                    ' UserAdd returning False means the user cancelled. Otherwise the returned
                    ' value goes to SSeek, and the name is read from the positioned child.
                    If NewName = False Then
                        GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
                    Else
                        DirectCast(oServ, IBrowsable).Children.SSeek(NewName)
                        NewName = DirectCast(oServ, IBrowsable).Children.Name
                    End If
                End If
            Else
                GLOB.AXLentAdmin.Errors("USER_CANCELLED").RaiseMe()
            End If

            Finally
            If Not oServ Is Nothing Then
                ' Runs after success and after a raised cancel error alike, detaching the UI
                ' before the server is released.
                UpgradeSupport.PLLIBICast_definst.CastXSignalUI(oServ).UI = Nothing
                oServ = Nothing
            End If
            End Try

        End With

        GetPVDBList = NewName

    End Function

End Class
