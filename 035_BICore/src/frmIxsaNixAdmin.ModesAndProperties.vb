Option Strict Off
Option Explicit On

Partial Friend Class frmIxsaNixAdmin

    ''' <summary>
    ''' What the window is open for.
    ''' </summary>
    Public Enum enumModes
        eAdministrator = 0
        eRunRepots = 1
        eOLAPManager = 2
        eETLManager = 3
        ePropertyView = 4
        eHistory = 5
        eSnapIn = 6
        eUser = 7
        eModeStatusWindow = 8
    End Enum

    Private components As System.ComponentModel.IContainer

    ' Set when loading the window failed; the factory then raises the pushed error.
    Public ErrorsLoading As Boolean
    ' Set by a child property window so that closing it resets this window's pre-close flags.
    Public ResetPreCloseFlagsOnClose As Boolean

    Private mblnNonMDI As Boolean
    ' Caption height (twips) and button height, measured when the window loads.
    Private FORM_CAPTION_HEIGHT As Single
    Private BUTTON_HEIGHT As Integer
    Private mblnStillLoading As Boolean
    Private mlngLastPropBottom As Integer
    Private mlngWindowLocked As Integer
    Private moLookupArray As Object
    Private marrScrollPosSteps As Object
    Private mblnFirstShowComplete As Boolean
    ' Form_Terminate has run.
    Private dr As Boolean
    ' The display rows last ghosted and highlighted while dragging.
    Private du As ListViewItem
    Private dv As ListViewItem
    Private tmrDisplayDrag As System.Windows.Forms.Timer
    ' The position the property frame flies back to when the edit scroll is reset: the top.
    Private ReadOnly numFlyBack As New Control

    ''' <summary>
    ''' The object the window browses.
    ''' </summary>
    Public Property RootNode() As PLLIB.IBrowsable
        Get
            Return moIxsaNixRootNode
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moIxsaNixRootNode = Value
            mvntRootNode = Value
        End Set
    End Property

    ''' <summary>
    ''' The object whose persisted string goes back to the calling control on update.
    ''' </summary>
    Public WriteOnly Property RootNodeAsVariant() As Object
        Set(ByVal Value As Object)
            mvntRootNode = Value
        End Set
    End Property

    Public WriteOnly Property NonMDI() As Boolean
        Set(ByVal Value As Boolean)
            mblnNonMDI = Value
        End Set
    End Property

    Public Sub SetFirstShowComplete()
        mblnFirstShowComplete = True
    End Sub

    ''' <summary>
    ''' Refreshes the explorer on the auto-refresh timer while on.
    ''' </summary>
    Private Property AutoRefresh() As Boolean
        Get
            Return timAutoRefresh.Enabled
        End Get
        Set(ByVal Value As Boolean)
            timAutoRefresh.Enabled = Value
        End Set
    End Property

    Private WriteOnly Property AutoRefreshInterval() As Integer
        Set(ByVal Value As Integer)
            timAutoRefresh.Interval = Value
        End Set
    End Property

    ''' <summary>
    ''' The scroll range of the property frame: from the top to the last property's top.
    ''' </summary>
    Private ReadOnly Property EditScrollMin() As Integer
        Get
            Return 0
        End Get
    End Property

    Private ReadOnly Property EditScrollMax() As Integer
        Get
            If Not IsArray(marrScrollPosSteps) Then Return 0
            Return marrScrollPosSteps(UBound(marrScrollPosSteps))
        End Get
    End Property

    ''' <summary>
    ''' True when the window's menu bar is the ribbon rather than the old toolbar: every window but
    ''' the property view sets the ribbon up when it loads, and the administrator and the report
    ''' manager build it when the window is activated.
    ''' </summary>
    Private Function IsRibbonAsOpposedToOldToolbarInUse() As Boolean
        Return Mode <> enumModes.ePropertyView And (eLaunchMode = eRunMode.eAdmin Or eLaunchMode = eRunMode.eClient)
    End Function

End Class
