Partial Public Class WizardReportLayoutMetro
    Inherits System.Windows.Controls.UserControl
    Implements System.Windows.Markup.IComponentConnector

    Friend WithEvents btnMainMenu As System.Windows.Controls.Button

    Friend WithEvents diskIcon As DiskIcon

    Friend WithEvents btnClose As System.Windows.Controls.Button

    Friend WithEvents rectColorLeft As System.Windows.Shapes.Rectangle

    Friend WithEvents rectColorRightExtension As System.Windows.Shapes.Rectangle

    Friend WithEvents rectColorRight As System.Windows.Shapes.Rectangle

    Friend WithEvents textBlock As System.Windows.Controls.TextBlock

    Friend WithEvents canvasFormulaBuilder As System.Windows.Controls.Canvas

    Friend WithEvents rectBlockerFB As System.Windows.Shapes.Rectangle

    Friend WithEvents borderFormulaBuilder As System.Windows.Controls.Border

    Friend WithEvents rectBlockerMessage As System.Windows.Shapes.Rectangle

    Friend WithEvents mcMain As MessageControlMetro

    Friend WithEvents qcMain As QuestionControlMetro

    Friend WithEvents gridSelect As System.Windows.Controls.Grid

    Friend WithEvents rectBlocker As System.Windows.Shapes.Rectangle

    Friend WithEvents borderHeading As System.Windows.Controls.Border

    Friend WithEvents txtSelectField1 As System.Windows.Controls.TextBlock

    Friend WithEvents btnCloseSelection As System.Windows.Controls.Button

    Friend WithEvents lstDataItemsSelect As System.Windows.Controls.ListBox

    Friend WithEvents lstRowDataItemsSelect As System.Windows.Controls.ListBox

    Friend WithEvents lstRowSetsSelect As System.Windows.Controls.ListBox

    Friend WithEvents lstHorizontalGroupByItemsSelect As System.Windows.Controls.ListBox

    Friend WithEvents borderGrouping As System.Windows.Controls.Border

    Private _contentLoaded As Boolean

    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Public Sub InitializeComponent() Implements System.Windows.Markup.IComponentConnector.InitializeComponent
        If _contentLoaded Then
            Return
        End If
        _contentLoaded = true
        Dim resourceLocater As System.Uri = New System.Uri("/MeldeRen;component/wizardreportlayoutmetro.xaml", System.UriKind.Relative)

        System.Windows.Application.LoadComponent(Me, resourceLocater)
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Sub System_Windows_Markup_IComponentConnector_Connect(ByVal connectionId As Integer, ByVal target As Object) Implements System.Windows.Markup.IComponentConnector.Connect
        Me._contentLoaded = True
    End Sub

    <System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("PresentationBuildTasks", "4.0.0.0")>  _
    Friend Function _CreateDelegate(ByVal delegateType As System.Type, ByVal handler As String) As System.Delegate
        Return System.Delegate.CreateDelegate(delegateType, Me, handler)
    End Function

End Class
