''' <summary>
''' The reporting-tree UI controller now in use; the controller registers itself when created.
''' </summary>
Friend Module Current
    Friend ReadOnly Property Controller As ReportingTreeUIController

    Friend Sub SetUIController(ByVal uiController As ReportingTreeUIController)
        _Controller = uiController
    End Sub
End Module
