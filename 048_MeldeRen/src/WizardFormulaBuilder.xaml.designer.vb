Partial Public Class WizardFormulaBuilder
    Inherits System.Windows.Controls.UserControl

    Friend WithEvents userControl As MeldeRen.WizardFormulaBuilder

    Friend WithEvents border As System.Windows.Controls.Border

    Friend WithEvents gridData As System.Windows.Controls.Grid

    Friend WithEvents tbFormulaBuilder As System.Windows.Controls.TextBlock

    Friend WithEvents gridScreen As System.Windows.Controls.Grid

    Friend WithEvents borderColumns As System.Windows.Controls.Border

    Friend WithEvents scrollColumns As System.Windows.Controls.ScrollViewer

    Friend WithEvents ddpHost As Blacklight.Wpf.Controls.DragDockPanelHostCustom

    Friend WithEvents lblFormula As System.Windows.Controls.Label

    Friend WithEvents rectColumnLeft As System.Windows.Shapes.Rectangle

    Friend WithEvents rectColumnRight As System.Windows.Shapes.Rectangle

    Friend WithEvents gridSelectionItems As System.Windows.Controls.Grid

    Friend WithEvents gsSelectionItems As System.Windows.Controls.GridSplitter

    Friend WithEvents lstDataItems As System.Windows.Controls.ListBox

    Friend WithEvents lstCustomItems As System.Windows.Controls.ListBox

    Friend WithEvents tbStandard As System.Windows.Controls.TextBlock

    Friend WithEvents tbCustom As System.Windows.Controls.TextBlock

    Friend WithEvents tbStandard_Copy As System.Windows.Controls.TextBlock

    Friend WithEvents lstFunctions As System.Windows.Controls.ListBox

    Friend WithEvents btnCollapseToggleExtra As System.Windows.Controls.Button

    Friend WithEvents btnCollapseToggle As System.Windows.Controls.Button

    Friend WithEvents sliderItemSize As System.Windows.Controls.Slider

    Friend WithEvents sliderItemSizeHeight As System.Windows.Controls.Slider

    Friend WithEvents btnClearAllExtra As System.Windows.Controls.Button

    Friend WithEvents btnClearAll As System.Windows.Controls.Button

    Friend WithEvents mcMain As MeldeRen.MessageControl

    Friend WithEvents txtValue As System.Windows.Controls.TextBox

    Friend WithEvents btnAddValue As System.Windows.Controls.Button

    Friend WithEvents btnClose_Copy As System.Windows.Controls.Button

    Friend WithEvents btnSave_Copy As System.Windows.Controls.Button

    Friend WithEvents btnClose As System.Windows.Controls.Button

    Friend WithEvents btnSave As System.Windows.Controls.Button

    Friend WithEvents btnTogglePercentageOld As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents border18 As System.Windows.Controls.Border

    Friend WithEvents btnTogglePercentage As System.Windows.Controls.Primitives.ToggleButton

    Friend WithEvents borderVariance As System.Windows.Controls.Border

    Friend WithEvents btnToggleVariance As System.Windows.Controls.Primitives.ToggleButton

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Loads the view's markup, as the XAML compiler writes it for a view.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/MeldeRen;component/wizardformulabuilder.xaml", System.UriKind.Relative))
    End Sub

End Class
