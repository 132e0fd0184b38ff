Partial Public Class WizardPaneUI
    Inherits System.Windows.Controls.UserControl
    
    '''<summary>
    '''userControl 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents userControl As Global.MeldeRen.WizardPaneUI
    
    '''<summary>
    '''border 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents border As Global.System.Windows.Controls.Border
    
    '''<summary>
    '''canvas1 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents canvas1 As Global.System.Windows.Controls.Canvas
    
    '''<summary>
    '''canvasLogo 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents canvasLogo As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''diskIcon 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents diskIcon As Global.MeldeRen.DiskIcon
    
    '''<summary>
    '''imageDynamic 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents imageDynamic As Global.System.Windows.Controls.Image
    
    '''<summary>
    '''textBlock 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents textBlock As Global.System.Windows.Controls.TextBlock
    
    '''<summary>
    '''gridButtons 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents gridButtons As Global.System.Windows.Controls.Grid
    
    '''<summary>
    '''btnEdit 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents btnEdit As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''btnWhatIf 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents btnWhatIf As Global.System.Windows.Controls.Button
    
    '''<summary>
    '''image 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents image As Global.System.Windows.Controls.Image
    
    '''<summary>
    '''imagePartner 的名稱欄位。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改這個欄位的宣告時，請將它從設計工具移至程式碼檔案。
    '''</remarks>
    Friend WithEvents imagePartner As Global.System.Windows.Controls.Image

    Private _contentLoaded As Boolean

    ''' <summary>
    ''' Loads the view's markup, as the XAML compiler writes it for a view.
    ''' </summary>
    Public Sub InitializeComponent()
        If _contentLoaded Then Return
        _contentLoaded = True
        System.Windows.Application.LoadComponent(Me, New System.Uri("/MeldeRen;component/wizardpaneui.xaml", System.UriKind.Relative))
    End Sub

End Class
