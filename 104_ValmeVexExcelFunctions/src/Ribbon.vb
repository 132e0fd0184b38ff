''' <summary>
''' Excel ribbon callback that shows the task pane through ThisAddIn.mnu_ShowTaskPane2, the same
''' call the pipe server's ShowTaskPane request makes.
''' </summary>
<System.Runtime.InteropServices.ComVisible(True)>
Public Class Ribbon
    Inherits ExcelDna.Integration.CustomUI.ExcelRibbon

    Public Sub OnShowTaskPane(ByVal control As ExcelDna.Integration.CustomUI.IRibbonControl)
        ThisAddIn.mnu_ShowTaskPane2()
    End Sub

End Class
