Imports Microsoft.Office.Interop

Module modExcelMenus
    Public oEvents As New CEvents
    Public Initialised As Boolean
    '---------------------------------------------------------------------
    'Create a sub-menu before or after a specified toolbar menu
    'OR add/find toolbar menu in relation to another menu
    '---------------------------------------------------------------------
    Public Function CBAddMenu(ByRef ExcelApp As Excel.Application, _
    ByRef strCBarName As String, ByRef strMenuName As String, Optional ByVal BeforeMenu As String = "", Optional ByVal AfterMenu As String = "") As Microsoft.Office.Core.CommandBarControl

        Dim cbrMenu As Microsoft.Office.Core.CommandBarControl
        Dim cbr As Microsoft.Office.Core.CommandBar
        Dim Pos As Integer
        On Error Resume Next
        ' If no command bar has this name, the lookup raises an error and a new bar with that name
        ' is added instead.
        cbr = ExcelApp.CommandBars(strCBarName)
        If Err.Number Then
            cbr = ExcelApp.CommandBars.Add(strCBarName)
            Err.Clear()
        End If
        On Error GoTo 0
        'First check where must go if in relation to other toolbar items
        If BeforeMenu > "" Then
            If IsObjectInControlsCollection(cbr, BeforeMenu) Then
                Pos = cbr.Controls(BeforeMenu).Index
            End If
        End If
        If AfterMenu > "" Then
            If IsObjectInControlsCollection(cbr, AfterMenu) Then
                ' AfterMenu is checked after BeforeMenu, so when both are found the AfterMenu
                ' position wins. For example, AfterMenu at index 3 gives Pos 4.
                Pos = cbr.Controls(AfterMenu).Index + 1
            End If
        End If
        With cbr
            If Not (IsObjectInControlsCollection(cbr, strMenuName)) Then
                ' Pos stays 0 when neither neighbour is given or found, so the popup is added at
                ' the end of the bar.
                If Pos > 0 Then 'If BeforeMenu or AfterMenu has been specified
                    cbrMenu = .Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup, , , Pos)
                Else
                    cbrMenu = .Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup)
                End If
            Else
                ' A menu that already exists under this name is reused, so repeated calls return
                ' the same control instead of adding a duplicate.
                cbrMenu = .Controls(strMenuName)
            End If
            cbrMenu.Caption = strMenuName
        End With
        Return cbrMenu
    End Function

    '-----------------------------------------------------------------------------------
    'Demonstration of Sub-Menu Creation
    '-----------------------------------------------------------------------------------
    Public Sub CBAddMenuDemo(ByRef ExcelApp As Excel.Application)
        'Delete custom menu first if it already exists
        CBDeleteCBControl(ExcelApp, "Worksheet Menu Bar", "Custom Menu Demo")

    End Sub

    '----------------------------------------------------------------------------
    'To add a child menu command to a menu
    '----------------------------------------------------------------------------
    Public Function CBAddMenuControl(ByRef cbrMenu As Microsoft.Office.Core.CommandBarControl, ByRef strCaption As String, ByRef strOnAction As String) As Microsoft.Office.Core.CommandBarButton
        Dim cbrButton As Microsoft.Office.Core.CommandBarButton
        With cbrMenu
            cbrButton = .Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton)
            With cbrButton
                .Caption = strCaption
                .Tag = .Caption
            End With
        End With
        Return cbrButton
    End Function

    '-----------------------------------------------------------------------------------
    'Delete a menu control (used here just to delete the sub-menu created above)
    '-----------------------------------------------------------------------------------
    Public Function CBDeleteCBControl(ByRef ExcelApp As Excel.Application, ByRef strCBarName As String, ByRef strCtlName As String)
        ' Errors are ignored, so deleting from a bar or control that does not exist does nothing.
        On Error Resume Next
        ExcelApp.CommandBars(strCBarName).Controls(strCtlName).Delete()
    End Function

    Public Function IsObjectInControlsCollection(ByRef Data As Object, Value As Object) As Boolean
        On Error Resume Next
        Dim control As Object

        ' Looking up a missing control raises an error, so True means only that the lookup raised
        ' none.
        control = Data.Controls(Value)
        Return (Err.Number = 0)
    End Function
    Public Sub KillEvdaviaMenu(ByRef ExelApp As Microsoft.Office.Interop.Excel.Application)
        ' This works on the application from UpgradeSupport.ExcelGlobal_definst, not on ExelApp.
        ' There is no error handler, so a missing "Evdavia" control raises an error to the
        ' caller.
        UpgradeSupport.ExcelGlobal_definst.Application.CommandBars("Worksheet Menu Bar").Controls("Evdavia").Delete()
    End Sub
End Module
