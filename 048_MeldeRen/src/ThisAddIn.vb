' Drives an Excel add-in: on workbook open, workbook activate and sheet activate it reads defined
' names and custom document properties, then shows, hides, relabels or enables ribbon controls and
' loads a skin, help files and resource strings from folders derived from paths stored in those
' names. RunStartupChecks is the hub that each event handler calls. It resets ribbon state,
' applies settings from a matching IExcelIntegrator bridge, loads theme and help files, runs the
' workbook's format and security checks, and finally tells each registered bridge whether a valid
' workbook was loaded. Settings live as properties on this add-in instance and are read elsewhere
' through Globals.ThisAddIn. Theme loading is skipped while the stored path equals RangeValue, and
' the before-close handler clears that value through UnloadTheme so the next workbook loads its
' theme afresh. Many steps swallow exceptions, so a failing lookup leaves defaults in place
' instead of interrupting Excel.
Imports Microsoft.Office.Core
Imports System.Windows
Imports System.Windows.Markup
Imports System.IO
Imports Evdavia.NET.Integration.Interfaces
Imports Evdavia.NET.Integration.Excel.Base
Imports System.Windows.Threading
Imports Excel = Microsoft.Office.Interop.Excel

Public Class ThisAddIn

#Region "Globals"

    ''' <summary>
    ''' Shared en-US culture available to other code; GetCultureInfo returns a cached, read-only
    ''' instance, so no caller can change its settings.
    ''' </summary>
    Public Shared _US_Culture As System.Globalization.CultureInfo = System.Globalization.CultureInfo.GetCultureInfo("en-US")

#End Region

#Region "Module Level Variables"

    ''' <summary>
    ''' Registered integration bridges. RunStartupChecks notifies each one at the end of every
    ''' check, LoadEOMIntegrationSettings searches them by GUID, and UpdateIntegrationLayouts pushes
    ''' layout lists to them. It must be assigned before the first workbook event, because
    ''' RunStartupChecks enumerates it directly.
    ''' </summary>
    Private _objBridges As List(Of IExcelIntegrator)
    ''' <summary>
    ''' True when the active workbook carries an EOM_INTEGRATION_GUID name. RunStartupChecks resets
    ''' it to False on every call and sets it again when that name is found, and the help loaders
    ''' read it to choose where the language code comes from.
    ''' </summary>
    Private _isExcelOnlyMode As Boolean
    Private _currentIntegrationGUID As String
    Private _showBITools As Boolean
    Private _languageCode As String
    ''' <summary>
    ''' These three column names are taken from the theme's XAML values in AttemptLoadTheme. They
    ''' are overwritten only when the theme supplies a non-empty value, so a theme without them
    ''' leaves whatever an earlier theme set.
    ''' </summary>
    Private _ColumnToApplyMatchRuleTo As String
    Private _ColumnToSimpleFilterForValue As String
    Private _ColumnToDescribeAccount As String
    ''' <summary>
    ''' Holds an empty array when the theme omits the value or gives [NONE]; otherwise it holds the
    ''' semicolon-separated parts of the theme value.
    ''' </summary>
    Private _OtherDisplayColumnsInDesignMode() As String

    Public Property ExcelBridges() As List(Of IExcelIntegrator)
        Get
            Return _objBridges
        End Get
        Set(ByVal value As List(Of IExcelIntegrator))
            _objBridges = value
        End Set
    End Property

    Public Property IsExcelOnlyMode() As Boolean
        Get
            Return Me._isExcelOnlyMode
        End Get
        Set(ByVal value As Boolean)
            Me._isExcelOnlyMode = value
        End Set
    End Property

    Public Property CurrentIntegrationGUID() As String
        Get
            Return Me._currentIntegrationGUID
        End Get
        Set(ByVal value As String)
            Me._currentIntegrationGUID = value
        End Set
    End Property
    Public Property ShowBITools() As Boolean
        Get
            Return Me._showBITools
        End Get
        Set(ByVal value As Boolean)
            Me._showBITools = value
        End Set
    End Property

    Public Property LanguageCode() As String
        Get
            Return Me._languageCode
        End Get
        Set(ByVal value As String)
            Me._languageCode = value
        End Set
    End Property

    Public Property ColumnToApplyMatchRuleTo() As String
        Get
            Return Me._ColumnToApplyMatchRuleTo
        End Get
        Set(ByVal value As String)
            Me._ColumnToApplyMatchRuleTo = value
        End Set
    End Property

    Public Property ColumnToSimpleFilterForValue() As String
        Get
            Return Me._ColumnToSimpleFilterForValue
        End Get
        Set(ByVal value As String)
            Me._ColumnToSimpleFilterForValue = value
        End Set
    End Property

    Public Property ColumnToDescribeAccount() As String
        Get
            Return Me._ColumnToDescribeAccount
        End Get
        Set(ByVal value As String)
            Me._ColumnToDescribeAccount = value
        End Set
    End Property

    Public Property OtherDisplayColumnsInDesignMode() As String()
        Get
            Return Me._OtherDisplayColumnsInDesignMode
        End Get
        Set(ByVal value As String())
            Me._OtherDisplayColumnsInDesignMode = value
        End Set
    End Property
    ''' <summary>
    ''' True when a valid BI Generator (Theme) has been loaded
    ''' </summary>
    ''' <remarks></remarks>
    Dim gBlnThemeLoaded As Boolean
    Public Property ThemeLoaded() As Boolean
        Get
            Return gBlnThemeLoaded
        End Get
        Set(ByVal value As Boolean)
            gBlnThemeLoaded = value
        End Set
    End Property
    ''' <summary>
    ''' Name of loaded BI Generator (Theme)
    ''' </summary>
    ''' <remarks></remarks>
    Dim gStrThemeName As String
    Public Property ThemeName() As String
        Get
            Return gStrThemeName
        End Get
        Set(ByVal value As String)
            gStrThemeName = value
        End Set
    End Property
    ''' <summary>
    ''' Path to Skin folder for loaded BI Generator (Theme)
    ''' </summary>
    ''' <remarks></remarks>
    Dim gStrThemePath As String
    Public Property ThemePath() As String
        Get
            Return gStrThemePath
        End Get
        Set(ByVal value As String)
            gStrThemePath = value
        End Set
    End Property
    ''' <summary>
    ''' Path to bi genie folder
    ''' </summary>
    ''' <remarks></remarks>
    Dim gStrThemeBasePath As String
    Public Property ThemeBasePath() As String
        Get
            Return gStrThemeBasePath
        End Get
        Set(ByVal value As String)
            gStrThemeBasePath = value
        End Set
    End Property
    ''' <summary>
    ''' We store a theme path in here once we've tried to load it, to prevent multiple load attempts on the same source
    ''' </summary>
    ''' <remarks></remarks>
    Dim gStrRangeValue As String
    Public Property RangeValue() As String
        Get
            Return gStrRangeValue
        End Get
        Set(ByVal value As String)
            gStrRangeValue = value
        End Set
    End Property
    ''' <summary>
    ''' The name of the Workbook we have loaded
    ''' </summary>
    ''' <remarks></remarks>
    Dim gStrWorkbookName As String
    Public Property WorkbookName() As String
        Get
            Return gStrWorkbookName
        End Get
        Set(ByVal value As String)
            gStrWorkbookName = value
        End Set
    End Property
    ''' <summary>
    ''' The windows handle of the current Excel Object
    ''' </summary>
    ''' <remarks></remarks>
    Dim gIntWorkbookHandle As Integer
    ''' <summary>
    ''' Set from Application.Hwnd once a workbook passes every check in RunStartupChecks.
    ''' </summary>
    Public Property WorkbookHandle() As Integer
        Get
            Return gIntWorkbookHandle
        End Get
        Set(ByVal value As Integer)
            gIntWorkbookHandle = value
        End Set
    End Property
    ''' <summary>
    ''' The filename for the help file as loaded from BI Genie
    ''' </summary>
    ''' <remarks></remarks>
    Dim gStrHelpFilename As String
    Public Property HelpFilePath() As String
        Get
            Return gStrHelpFilename
        End Get
        Set(ByVal value As String)
            gStrHelpFilename = value
        End Set
    End Property


    Dim gStrHelpFilenameMetro As String
    Public Property HelpFilePathMetro() As String
        Get
            Return gStrHelpFilenameMetro
        End Get
        Set(ByVal value As String)
            gStrHelpFilenameMetro = value
        End Set
    End Property


    Dim gStrHelpPageUrl As String
    Public Property HelpPageUrl() As String
        Get
            If Not String.IsNullOrEmpty(gStrHelpPageUrl) Then
                If gStrHelpPageUrl.StartsWith("www", StringComparison.Ordinal) Then
                    Return "http://" + gStrHelpPageUrl
                Else
                    Return gStrHelpPageUrl
                End If
            Else
                Return gStrHelpPageUrl
            End If
        End Get
        Set(ByVal value As String)
            ' The Nothing test comes first, so a null value is stored as is instead of failing on
            ' StartsWith.
            If value IsNot Nothing AndAlso value.StartsWith("www", StringComparison.Ordinal) Then
                gStrHelpPageUrl = "http://" + value
            Else
                gStrHelpPageUrl = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Filename for config file as loaded from config file
    ''' </summary>
    ''' <remarks></remarks>
    Dim gStrConfigFileName As String
    Public Property ConfigFilePath() As String
        Get
            Return gStrConfigFileName
        End Get
        Set(ByVal value As String)
            gStrConfigFileName = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean for determining if we are in X3 mode
    ''' </summary>
    ''' <remarks></remarks>
    Dim blnIsX3Mode As Boolean
    Public Property IsX3Mode() As Boolean
        Get
            Return blnIsX3Mode
        End Get
        Set(ByVal value As Boolean)
            blnIsX3Mode = value
        End Set
    End Property
    ''' <summary>
    ''' Boolean for determining if we are connected to X3
    ''' </summary>
    ''' <remarks></remarks>
    Dim blnIsX3Connected As Boolean
    Public Property IsX3Connected() As Boolean
        Get
            Return blnIsX3Connected
        End Get
        Set(ByVal value As Boolean)
            blnIsX3Connected = value
        End Set
    End Property

    Dim gBlnReportLayoutActive As Boolean
    ''' <summary>
    ''' True when the BI Generator is active
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ReportLayoutActive() As Boolean
        Get
            Return gBlnReportLayoutActive
        End Get
        Set(ByVal value As Boolean)
            gBlnReportLayoutActive = value
        End Set
    End Property

    Dim gBlnEditTreeOpen As Boolean
    Public Property EditTreeOpen() As Boolean
        Get
            Return gBlnEditTreeOpen
        End Get
        Set(ByVal value As Boolean)
            gBlnEditTreeOpen = value
        End Set
    End Property

    Dim gHwndEditTreeHwnd As IntPtr
    Public Property EditTreeHwnd() As IntPtr
        Get
            Return gHwndEditTreeHwnd
        End Get
        Set(ByVal value As IntPtr)
            gHwndEditTreeHwnd = value
        End Set
    End Property

    Dim gBlnEditInstructionsOpen As Boolean
    Public Property EditInstructionsOpen() As Boolean
        Get
            Return gBlnEditInstructionsOpen
        End Get
        Set(ByVal value As Boolean)
            gBlnEditInstructionsOpen = value
        End Set
    End Property
    Dim gHwndEditInstructionsHwnd As IntPtr
    Public Property EditInstructionsHwnd() As IntPtr
        Get
            Return gHwndEditInstructionsHwnd
        End Get
        Set(ByVal value As IntPtr)
            gHwndEditInstructionsHwnd = value
        End Set
    End Property

    Dim gBlnDistSettingsOpen As Boolean
    Public Property DistSettingsOpen() As Boolean
        Get
            Return gBlnDistSettingsOpen
        End Get
        Set(ByVal value As Boolean)
            gBlnDistSettingsOpen = value
        End Set
    End Property
    Dim gHwndDistSettingsHwnd As IntPtr
    Public Property DistSettingsHwnd() As IntPtr
        Get
            Return gHwndDistSettingsHwnd
        End Get
        Set(ByVal value As IntPtr)
            gHwndDistSettingsHwnd = value
        End Set
    End Property
    ''' <summary>
    ''' String to store what to display when Genie is not licensed
    ''' </summary>
    ''' <remarks></remarks>
    Private gStrGenieNotLicensedText As String
    Public Property GenieNotLicensedText() As String
        Get
            Return gStrGenieNotLicensedText
        End Get
        Set(ByVal value As String)
            gStrGenieNotLicensedText = value
        End Set
    End Property

    ''' <summary>
    ''' Global Variable defining whether we are using Period instead of Month
    ''' </summary>
    ''' <remarks></remarks>
    Dim gBlnUsePeriodInsteadOfMonth As Boolean
    ''' <summary>
    ''' AttemptLoadTheme resets this to False before reading the theme. RunStartupChecks uses it to
    ''' choose between the period and month texts of the change button.
    ''' </summary>
    Public Property UsePeriodInsteadOfMonth() As Boolean
        Get
            Return gBlnUsePeriodInsteadOfMonth
        End Get
        Set(ByVal value As Boolean)
            gBlnUsePeriodInsteadOfMonth = value
        End Set
    End Property

    Dim gBlnReportingTreesAvailable As Boolean
    ''' <summary>
    ''' Reset to False at the start of each theme load and then set from the theme's
    ''' UseReportingTrees value. RunStartupChecks shows the reporting trees button only when this is
    ''' True and IsRDAMode is False.
    ''' </summary>
    Public Property ReportingTreesAvailable() As Boolean
        Get
            Return gBlnReportingTreesAvailable
        End Get
        Set(ByVal value As Boolean)
            gBlnReportingTreesAvailable = value
        End Set
    End Property

    Dim gBlnPublishingAvailable As Boolean
    ''' <summary>
    ''' Reset to False at the start of each theme load and then set from UsePublishing. Decides
    ''' whether RunStartupChecks shows the distribution group.
    ''' </summary>
    Public Property PublishingAvailable() As Boolean
        Get
            Return gBlnPublishingAvailable
        End Get
        Set(ByVal value As Boolean)
            gBlnPublishingAvailable = value
        End Set
    End Property

    Dim gLstLayoutsList As List(Of String)
    Public Property LayoutsList() As List(Of String)
        Get
            Return gLstLayoutsList
        End Get
        Set(ByVal value As List(Of String))
            gLstLayoutsList = value
        End Set
    End Property

    Dim blnIsDevMode As Boolean
    Public Property IsDevMode() As Boolean
        Get
            Return blnIsDevMode
        End Get
        Set(ByVal value As Boolean)
            blnIsDevMode = value
        End Set
    End Property

    Dim blnNewReportWorkflow As Boolean
    Public Property NewReportWorkflow() As Boolean
        Get
            Return blnNewReportWorkflow
        End Get
        Set(ByVal value As Boolean)
            blnNewReportWorkflow = value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Loads theme settings from the first XAML file in a BIRES\SKIN folder beside the file named
    ''' by Path. Path is a defined-name value, so quotes and equals signs are stripped first. For
    ''' example, ="C:\App\Tool.exe" becomes C:\App\Tool.exe; dropping the last segment gives C:\App,
    ''' and the folder searched is C:\App\BIRES\SKIN\. Returns True whenever a XAML file is found,
    ''' even if reading its values fails. A missing folder, no XAML file, or a path without a
    ''' separator (Substring with -1 throws into the outer catch) returns False.
    ''' </summary>
    Private Function AttemptLoadTheme(Path As String) As Boolean
        Dim blnReturnVal As Boolean = False

        ' The three feature flags are reset on every call, so a theme that omits a value, or a
        ' failed load, leaves that feature off rather than keeping the previous workbook's
        ' setting.
        Try
            ''since AttemptLoadTheme now has more checks that may be defaulted to false, let's start by defaulting and then letting it be set in code
            Me.UsePeriodInsteadOfMonth = False
            Me.ReportingTreesAvailable = False
            Me.PublishingAvailable = False
            If Not String.IsNullOrEmpty(Path) Then
                Path = Path.Replace("""", "")
                Path = Path.Replace("=", "")
                ''Check for the existence of the theme.
                Path = Path.Substring(0, Path.LastIndexOf(IO.Path.DirectorySeparatorChar))
                ' The trailing separator matters: ThemeBasePath keeps it, and GetImageFile joins a
                ' base path and a file name by plain concatenation.
                Path = IO.Path.Combine(Path, "BIRES", "SKIN") & IO.Path.DirectorySeparatorChar
                If Directory.Exists(Path) Then

                    ' Only the first match is used; if several XAML files exist, the one taken
                    ' depends on the order in which Directory.GetFiles returns them.
                    Dim ThemeFiles() As String = Directory.GetFiles(Path, "*.xaml")
                    If ThemeFiles.Count > 0 Then
                        ''We may have a valid theme.
                        Me.ThemeName = GetFileNameFromPath(ThemeFiles(0))
                        Me.ThemePath = ThemeFiles(0)
                        Me.ThemeBasePath = Path
                        ' ThemeLoaded becomes True as soon as a file is found, before its contents
                        ' are read, so a file that later fails to parse still counts as loaded.
                        Me.ThemeLoaded = True
                        ''Load the theme into an object to get the name of the Launch Button image.
                        Dim fsFileStream As FileStream = Nothing
                        Try
                            ' Opened read-only. The stream is closed both after a successful read
                            ' and in the catch, so a parse error does not leave the file open.
                            fsFileStream = New FileStream(ThemePath, FileMode.Open, FileAccess.Read)
                            Dim resobjDictionary As Dictionary(Of String, String) = ReadThemeValues(fsFileStream)
                            Dim strLaunchButtonName As String = GetThemeValue(resobjDictionary, "LaunchButtonImageFileName")
                            Globals.Ribbons.SIRibbon.btnLaunchWizard.Image = My.Resources.icons8_start_32_dark
                            ''Now we get a few other values directly from the XAML file instead of a settings file
                            Dim strUsePeriodInsteadOfMonth As String = GetThemeValue(resobjDictionary, "UsePeriodInsteadOfMonth")
                            If Not String.IsNullOrEmpty(strUsePeriodInsteadOfMonth) Then
                                ' The comparison is case-insensitive on the text TRUE, so True or
                                ' true enable the flag, while any other non-empty text, such as
                                ' yes or 1, sets it to False.
                                UsePeriodInsteadOfMonth = If(strUsePeriodInsteadOfMonth.ToUpper = "TRUE", True, False)
                            End If
                            Dim strUseReportingTrees As String = GetThemeValue(resobjDictionary, "UseReportingTrees")
                            If Not String.IsNullOrEmpty(strUseReportingTrees) Then
                                ReportingTreesAvailable = If(strUseReportingTrees.ToUpper = "TRUE", True, False)
                            End If

                            Dim strUsePublishing As String = GetThemeValue(resobjDictionary, "UsePublishing")
                            If Not String.IsNullOrEmpty(strUsePublishing) Then
                                PublishingAvailable = If(strUsePublishing.ToUpper = "TRUE", True, False)
                            End If
                            ' Unlike the three flags above, these column names are not reset
                            ' first, so they keep their earlier values when this theme lacks them.
                            Dim strColumnToApplyMatchRuleTo As String = GetThemeValue(resobjDictionary, "ColumnToApplyMatchRuleTo")
                            If Not String.IsNullOrEmpty(strColumnToApplyMatchRuleTo) Then
                                ColumnToApplyMatchRuleTo = strColumnToApplyMatchRuleTo
                            End If

                            Dim strColumnToSimpleFilterForValue As String = GetThemeValue(resobjDictionary, "ColumnToSimpleFilterForValue")
                            If Not String.IsNullOrEmpty(strColumnToSimpleFilterForValue) Then
                                ColumnToSimpleFilterForValue = strColumnToSimpleFilterForValue
                            End If

                            Dim strColumnToDescribeAccount As String = GetThemeValue(resobjDictionary, "ColumnToDescribeAccount")
                            If Not String.IsNullOrEmpty(strColumnToDescribeAccount) Then
                                ColumnToDescribeAccount = strColumnToDescribeAccount
                            End If

                            ' There are three outcomes. A missing or empty value gives an empty
                            ' array, and [NONE] in any letter case also gives an empty array. Any
                            ' other text is split on semicolons, so A;B;C gives three entries, and
                            ' a trailing semicolon adds an empty last entry.
                            Dim strOtherDisplayColumnsInDesignMode As String = GetThemeValue(resobjDictionary, "OtherDisplayColumnsInDesignMode")
                            Dim blnShapesAreAllowedInReportStructureLayers As Boolean = False
                            If Not String.IsNullOrEmpty(strOtherDisplayColumnsInDesignMode) Then
                                If Not strOtherDisplayColumnsInDesignMode.ToUpper = "[NONE]" Then
                                    Dim arrOtherDisplayColumnsInDesignMode() As String = strOtherDisplayColumnsInDesignMode.Split(CChar(";"))
                                    OtherDisplayColumnsInDesignMode = arrOtherDisplayColumnsInDesignMode
                                    blnShapesAreAllowedInReportStructureLayers = True
                                End If
                            End If
                            ' Replaces any previous array with an empty one when this theme does
                            ' not provide usable columns.
                            If blnShapesAreAllowedInReportStructureLayers = False Then
                                OtherDisplayColumnsInDesignMode = {}
                            End If

                            fsFileStream.Close()
                            fsFileStream = Nothing

                        Catch ex As Exception
                            If fsFileStream IsNot Nothing Then fsFileStream.Close()

                        End Try

                        ' Reached even when the inner try failed, because that catch swallows the
                        ' error.
                        blnReturnVal = True
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Return blnReturnVal

    End Function

    ''' <summary>
    ''' Clears the theme identity and the cached RangeValue, so RunStartupChecks will load a theme
    ''' again for the next workbook. ThemeBasePath, the feature flags and the column settings are
    ''' left as they are.
    ''' </summary>
    Private Sub UnloadTheme()

        Me.ThemeName = ""
        Me.ThemePath = ""
        Me.ThemeLoaded = False
        Me.RangeValue = ""

    End Sub

    ''' <summary>
    ''' Builds a key-to-text map from a XAML resource file. Every element is checked in document
    ''' order for an x:Key attribute, and that element's trimmed inner text becomes the value. When
    ''' two elements share a key, the first one wins, because later duplicates are skipped rather
    ''' than overwriting it.
    ''' </summary>
    Private Function ReadThemeValues(ByVal ThemeStream As Stream) As Dictionary(Of String, String)
        Dim dicValues As New Dictionary(Of String, String)
        Dim xmlSettings As New System.Xml.XmlReaderSettings()
        ' DTDs are ignored and no resolver is set, so loading does not fetch external entities or
        ' schemas.
        xmlSettings.DtdProcessing = System.Xml.DtdProcessing.Ignore
        xmlSettings.XmlResolver = Nothing
        Using rdrTheme As System.Xml.XmlReader = System.Xml.XmlReader.Create(ThemeStream, xmlSettings)
            Dim xmlDoc As New System.Xml.XmlDocument()
            xmlDoc.XmlResolver = Nothing
            xmlDoc.Load(rdrTheme)
            For Each elTheme As System.Xml.XmlElement In xmlDoc.GetElementsByTagName("*")
                ' GetAttribute with a namespace returns an empty string when the attribute is
                ' absent, which the next test filters out.
                Dim strKey As String = elTheme.GetAttribute("Key", "http://schemas.microsoft.com/winfx/2006/xaml")
                If Not String.IsNullOrEmpty(strKey) AndAlso Not dicValues.ContainsKey(strKey) Then
                    dicValues.Add(strKey, elTheme.InnerText.Trim())
                End If
            Next
        End Using
        Return dicValues
    End Function

    ''' <summary>
    ''' Returns Nothing for a missing key. Callers test the result with IsNullOrEmpty, so missing
    ''' and empty values are treated alike.
    ''' </summary>
    Private Function GetThemeValue(ByVal Values As Dictionary(Of String, String), ByVal Key As String) As String
        Dim strValue As String = Nothing
        Values.TryGetValue(Key, strValue)
        Return strValue
    End Function

    Private Function GetImageFile(ByVal BasePath As String, ByVal Filename As String) As System.Drawing.Image

        ' Joins by concatenation, not Path.Combine, so BasePath must end with a separator, as
        ' ThemeBasePath does after AttemptLoadTheme.
        Return System.Drawing.Image.FromFile(BasePath + Filename)

    End Function

#Region "Startup"

    Public ReadOnly Property Dispatcher() As Dispatcher
        Get
            Return _dispatcher
        End Get
    End Property

    ''' <summary>
    ''' Runs the startup checks without the load-time ribbon reset whenever the user switches
    ''' sheets, so button states follow the active sheet.
    ''' </summary>
    Private Sub App_Sheet_Activate(Sh As Microsoft.Office.Interop.Excel.Worksheet) Handles Application.SheetActivate
        ' Sh.Parent is assigned late-bound to a Workbook. The checks read defined names from
        ' Application.ActiveWorkbook and use this workbook for the format, security and sheet
        ' tests.
        Dim wb As Microsoft.Office.Interop.Excel.Workbook = Sh.Parent
        Try
            RunStartupChecks(wb, False)
            AddInManager.ManageAddInsBasedOnVersion(AddInManager.AddInManagerEvent.ActivateOrOpen)
        Catch ex As Exception
        End Try
        Try
            ' A forced full collection that also waits for pending finalizers lets finalizers of
            ' released COM wrappers run before the handler returns; failures here are ignored.
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub App_Sheet_Change(Sh As Object, Target As Microsoft.Office.Interop.Excel.Range) Handles Application.SheetChange
    End Sub

    ''' <summary>
    ''' Decides which ribbon elements to show and which resources to load for the given workbook,
    ''' then notifies the bridges. LoadEvent is True for workbook open and activate and False for
    ''' sheet activate; only the True case first hides the document-dependent groups and marks
    ''' nothing as loaded. Order matters: integration settings are applied before the resource and
    ''' help loaders, since those read IsExcelOnlyMode and LanguageCode.
    ''' </summary>
    Private Sub RunStartupChecks(ByRef Workbook As Microsoft.Office.Interop.Excel.Workbook, LoadEvent As Boolean)

        ' Set only on the path where a permitted, compatible workbook loads fully. It decides
        ' whether bridges receive ValidWorkbookLoaded or InvalidWorkbookLoaded.
        Dim blnWbHasExcelBridgeRange As Boolean = False

        'make sure tab is displayed
        Globals.Ribbons.SIRibbon.TabSI.Visible = True
        ' These defaults are restored on every call, so a workbook without an integration GUID
        ' does not inherit excel-only mode from the previously active one.
        Globals.ThisAddIn.IsExcelOnlyMode = False
        Globals.ThisAddIn.CurrentIntegrationGUID = ""
        Globals.ThisAddIn.ShowBITools = True

        If LoadEvent = True Then
            Globals.Ribbons.SIRibbon.menuGenerate.Enabled = False
            SetRDAMode()
            Globals.Ribbons.SIRibbon.ToggleNoDocumentLoaded(True)
            Globals.Ribbons.SIRibbon.ToggleNoDistDocumentLoaded(True)

            Globals.Ribbons.SIRibbon.Loaded = False
            Globals.Ribbons.SIRibbon.DistLoaded = False
            Globals.Ribbons.SIRibbon.grpDistributionSI.Visible = False
            Globals.Ribbons.SIRibbon.grpReportToolsSI.Visible = False
            Try
                ' Any failure to hide the drill-down context button is ignored so that the reset
                ' continues.
                Me.btnContextMenuDrillDown.Visible = False
            Catch ex As Exception

            End Try

            AddInManager.ManageAddInsBasedOnVersion(AddInManager.AddInManagerEvent.ActivateOrOpen)

        End If

        Dim strGuid As String
        Dim blnGuidExists As Boolean = False
        ' Looks up the EOM_INTEGRATION_GUID defined name; blnGuidExists is set through the ByRef
        ' argument.
        strGuid = GetEOMIntegrationGUID(blnGuidExists)

        ' In excel-only mode, the tab's visibility follows the matched bridge's ShowBITools and
        ' overrides the True set above. If no bridge matches, ShowBITools keeps that True default.
        If blnGuidExists Then
            Me.IsExcelOnlyMode = True
            Me.CurrentIntegrationGUID = strGuid
            LoadEOMIntegrationSettings(strGuid)
            Globals.Ribbons.SIRibbon.TabSI.Visible = Me.ShowBITools
        End If

        Dim blnRangeExists As Boolean = False
        Dim strExePath As String
        ' blnRangeExists becomes True when an executable-path name resolves. When it stays False,
        ' the method skips straight to the X3-only branch near the end.
        strExePath = GetExecutablePath(blnRangeExists)

        ' The add-in's own folder, ending with a separator; resources for excel-only and X3 modes
        ' are loaded from here.
        Dim strStartupPath As String = System.AppDomain.CurrentDomain.BaseDirectory

        If blnRangeExists Then

            ' Excel-only mode skips the theme entirely and loads resources and help from the
            ' add-in folder, using the bridge's language.
            If Me.IsExcelOnlyMode Then
                AttemptLoadResourceFile(strStartupPath, Me.LanguageCode)
                Globals.Ribbons.SIRibbon.LoadFields()
                Me.GenieNotLicensedText = modResource.GetResValue("SKIN_GENIE_NOT_LICENSED_TEXT", "Designer Not Licensed")
                Try
                    ' strStartupPath ends with a separator, so the trimming in AttemptLoadHelpfile
                    ' keeps the add-in folder itself. For example "C:\AddIn\" becomes
                    ' "C:\AddIn\BIRES\Help\<lang>".
                    AttemptLoadHelpfile(strStartupPath)
                    AttemptLoadHelpfileMetro()
                Catch ex As Exception

                End Try
            Else
                ' Skips the whole theme, help and resource load while the path equals the last one
                ' tried. For example, switching between two sheets of the same workbook reuses the
                ' loaded theme, but after UnloadTheme clears RangeValue the next workbook triggers
                ' a fresh load.
                If Me.RangeValue <> strExePath Then
                    ''As a means of preventing looking for the Theme and attempting
                    ''to load it over and over, we will only Look for it once per
                    ''distinct ENG_BI_EXE_FULL_PATH entry.
                    Try
                        AttemptLoadTheme(strExePath)
                    Catch ex As Exception

                    End Try
                    ' Recorded after the attempt rather than only on success, so a path whose
                    ' theme failed to load is not retried until RangeValue changes.
                    Me.RangeValue = strExePath
                    ''Attempt to load the helpfile.
                    Try
                        AttemptLoadHelpfile(strExePath)
                    Catch ex As Exception

                    End Try
                    Try
                        AttemptLoadHelpfileMetro()
                    Catch ex As Exception

                    End Try

                    ''Attempt to load the resource files.
                    Try
                        ' X3 mode loads resources from the add-in folder in Excel's language, plus
                        ' a local resource file. Otherwise, resources come from beside the
                        ' executable in the language returned by GetLanguageCode.
                        If IsX3Mode = True Then
                            AttemptLoadResourceFile(strStartupPath, modResource.GetLanguageCodeFromExcel().ToLower())
                            modResource.AttemptLoadLocalResourceFile(modResource.GetLanguageCodeFromExcel().ToLower())
                        Else
                            AttemptLoadResourceFile(strExePath, modResource.GetLanguageCode().ToLower())
                        End If
                        Globals.Ribbons.SIRibbon.LoadFields()
                        Me.GenieNotLicensedText = modResource.GetResValue("SKIN_GENIE_NOT_LICENSED_TEXT", "Designer Not Licensed")
                    Catch ex As Exception

                    End Try

                    ''Attempt to load the translated help categories.
                    Try
                        modHelpTopics.AttemptLoadHelpTopicsFile()
                    Catch ex As Exception

                    End Try

                End If

            End If

            ' A readable repository-path name is enough to show report tools; distribution is
            ' added only when the loaded theme enabled publishing.
            If DoesBIREPOSRangeExist() Then
                If Globals.ThisAddIn.PublishingAvailable Then
                    Globals.Ribbons.SIRibbon.grpDistributionSI.Visible = True
                    Globals.Ribbons.SIRibbon.DistLoaded = True
                    Globals.Ribbons.SIRibbon.ToggleNoDistDocumentLoaded(False)
                End If

                Try
                    ' The drill-down context button is shown only for workbooks not generated by
                    ' an older version.
                    If AddInManager.IsWorkbookGeneratedByOldVersion = False Then
                        Me.btnContextMenuDrillDown.Visible = True
                    End If


                Catch ex As Exception

                End Try

                Globals.Ribbons.SIRibbon.grpReportToolsSI.Visible = True
            End If

            ''Determine if Genie & Master Data Range exists. Do not check for the rest of the ranges here.
            If Global.Evdavia.XLBI.WorkbookInspector.DoesGenieMasterDataExist(Workbook) Then
                ''We know that if we reach this point the Genie Mode is active.
                Globals.Ribbons.SIRibbon.Loaded = True
                ' From here on, the ribbon is marked loaded. The security check runs before the
                ' format check, and each failure writes a message to labNotLoaded instead of
                ' enabling the menus.
                If Global.Evdavia.XLBI.SecurityChecker.IsGenieAllowedForWorkbook(Workbook) Then
                    ''Attempt to open the Workbook.
                    If IsGenieCompatibleFormat(Workbook.FileFormat) Then
                        ' Each menu is enabled only when its loader reports success.
                        Globals.Ribbons.SIRibbon.menuGenerate.Enabled = LoadGenerateMenu(Globals.Ribbons.SIRibbon.menuGenerate)
                        Globals.Ribbons.SIRibbon.menuEdit.Enabled = LoadEditMenu(Globals.Ribbons.SIRibbon.menuEdit)
                        Globals.Ribbons.SIRibbon.ToggleNoDocumentLoaded(False)
                        blnWbHasExcelBridgeRange = True

                        ' And does not short-circuit, so IsRDAMode is evaluated even when the
                        ' mapper property is missing.
                        If MapperAvailable(Workbook) And Not IsRDAMode() Then
                            Globals.Ribbons.SIRibbon.btnMappingTool.Visible = True
                        Else
                            Globals.Ribbons.SIRibbon.btnMappingTool.Visible = False
                        End If

                        If ReportingTreesAvailable And Not IsRDAMode() Then
                            Globals.Ribbons.SIRibbon.btnReportingTrees.Visible = True
                        Else
                            Globals.Ribbons.SIRibbon.btnReportingTrees.Visible = False
                        End If

                        If PublishingAvailable Then
                            Globals.Ribbons.SIRibbon.grpDistributionSI.Visible = True
                        Else
                            Globals.Ribbons.SIRibbon.grpDistributionSI.Visible = False
                        End If

                        ' Only the button's label, screen tip and super tip change between the
                        ' period and month wording.
                        If UsePeriodInsteadOfMonth Then
                            Globals.Ribbons.SIRibbon.btnChangeMonth.Label = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_CHANGE_PERIOD", "Change Period")
                            Globals.Ribbons.SIRibbon.btnChangeMonth.ScreenTip = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_CHANGE_PERIOD", "Change Period")
                            Globals.Ribbons.SIRibbon.btnChangeMonth.SuperTip = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_CHANGE_PERIOD_SUPERTIP", "Changing the period causes values in your layouts to include only balances up to the end of that period.")
                        Else
                            Globals.Ribbons.SIRibbon.btnChangeMonth.Label = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_CHANGE_MONTH", "Change Month")
                            Globals.Ribbons.SIRibbon.btnChangeMonth.ScreenTip = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_CHANGE_MONTH", "Change Month")
                            Globals.Ribbons.SIRibbon.btnChangeMonth.SuperTip = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_CHANGE_MONTH_SUPERTIP", "Changing the month causes values in your layouts to include only balances up to the end of that month.")
                        End If

                        ' RDA mode hides report tools even if the repository-path check above
                        ' showed them.
                        If IsRDAMode() Then
                            Globals.Ribbons.SIRibbon.grpReportToolsSI.Visible = False
                        End If

                        ''We want to save the window handle to the integration in the WorkbookHandle property.
                        WorkbookHandle = Globals.ThisAddIn.Application.Hwnd
                        ' The change-month, what-if and data-setup buttons are enabled only when
                        ' the active sheet was generated by Genie.
                        Me.ToggleGenieSheet(Global.Evdavia.XLBI.WorkbookInspector.WasWorksheetGeneratedByGenie(Workbook, Workbook.ActiveSheet.Name))
                    Else
                        Dim msg = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_UNSUPPORTED_WORKBOOK_FORMAT", "Unsupported Workbook Format")
                        Globals.Ribbons.SIRibbon.labNotLoaded.Label = msg
                    End If
                Else
                    ' Message priority when the security check fails: an unsupported format comes
                    ' first, then the theme's not-licensed text if one was loaded, then the
                    ' resource default.
                    If Not IsGenieCompatibleFormat(Workbook.FileFormat) Then
                        Dim msg = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_UNSUPPORTED_WORKBOOK_FORMAT", "Unsupported Workbook Format")
                        Globals.Ribbons.SIRibbon.labNotLoaded.Label = msg
                    ElseIf Not String.IsNullOrEmpty(GenieNotLicensedText) Then
                        Globals.Ribbons.SIRibbon.labNotLoaded.Label = GenieNotLicensedText
                    Else
                        Dim msg = modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_RUNSTARTUPCHECKS_GENIE_NOT_LICENSED", "Genie Not Licensed")
                        Globals.Ribbons.SIRibbon.labNotLoaded.Label = msg
                    End If
                End If
            End If
        Else
            If Me.IsX3Mode = True Then
                AttemptLoadResourceFile(strStartupPath, modResource.GetLanguageCodeFromExcel().ToLower())
                Globals.Ribbons.SIRibbon.LoadFields()
            End If
        End If

        GC.Collect()
        GC.WaitForPendingFinalizers()
        GC.WaitForFullGCComplete()

        ' Each bridge receives exactly one notification per call. Any path that did not set
        ' blnWbHasExcelBridgeRange counts as invalid, including workbooks without the
        ' executable-path names.
        For Each objBridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
            If blnWbHasExcelBridgeRange Then
                objBridge.WorkbookEvents.ValidWorkbookLoaded()
            Else
                objBridge.WorkbookEvents.InvalidWorkbookLoaded()
            End If
        Next

    End Sub

    ''' <summary>
    ''' Copies ribbon visibility, language and help URL from the first bridge whose IntegrationGUID
    ''' equals the workbook's value. With no match, the properties keep their current values.
    ''' </summary>
    Private Sub LoadEOMIntegrationSettings(IntegrationGUID As String)
        For Each objbridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
            If objbridge.IntegrationGUID = IntegrationGUID Then
                Me.ShowBITools = objbridge.RibbonUI.ShowBITools
                Me.LanguageCode = objbridge.LanguageCode
                Me.HelpPageUrl = objbridge.HelpFileURL
                Exit For
            End If
        Next
    End Sub


    ''' <summary>
    ''' Only EvdaviaMapper_MapColumnName is checked first. A missing
    ''' EvdaviaMapper_NewColumnMappedName throws while reading and ends in the same message box.
    ''' </summary>
    Public Sub ShowMapper(ByRef ExcelWorkBook As Microsoft.Office.Interop.Excel.Workbook)

        Dim strCDPColumnName As String
        Dim strCDPNewColumnName As String

        Try
            If MapperAvailable(ExcelWorkBook) = False Then

                Throw New Exception(String.Format(modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_SHOWMAPPER_CUSTOM_PROPERTY_NOT_EXISTS", "The custom document property [{0}] does not exist."), "EvdaviaMapper_MapColumnName"))
            End If
            'Mapper is available we need to get both the ColumnName and then NewColumnName from the Custom Document Properties
            strCDPColumnName = ExcelWorkBook.CustomDocumentProperties("EvdaviaMapper_MapColumnName").value
            strCDPNewColumnName = ExcelWorkBook.CustomDocumentProperties("EvdaviaMapper_NewColumnMappedName").value

            Dim cMapper As New ExcelDesignerSIAddin.Custom

            'We need to be subtle, open the form without setting the VISIBLE to TRUE
            cMapper.MapAccountCategories(ExcelWorkBook, Nothing, strCDPColumnName, strCDPNewColumnName, 0)


        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation, modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_SHOWMAPPER_ERROR_OCCURRED", "An Error Occurred"))
        End Try

    End Sub

    ''' <summary>
    ''' Builds a per-process pipe name. GetWindowThreadProcessId writes the id of the process that
    ''' owns Excel's main window into procId, so two Excel instances get different names while every
    ''' call within one instance returns the same name.
    ''' </summary>
    Friend ReadOnly Property PipeName() As String
        Get
            Dim procId As New IntPtr()
            GetWindowThreadProcessId(Globals.ThisAddIn.Application.Hwnd, procId)
            Return String.Format("SYRACUSESERVER_{0}_442aad76-024c-490a-904a-ccb855aea292", procId.ToInt32)
        End Get
    End Property

    ''' <summary>
    ''' Uses the same scheme as PipeName, with a different prefix and suffix, so the wizard gets its
    ''' own per-process channel name.
    ''' </summary>
    Friend ReadOnly Property WizardPipeName() As String
        Get
            Dim procId As New IntPtr()
            GetWindowThreadProcessId(Globals.ThisAddIn.Application.Hwnd, procId)
            Return String.Format("MeldeRenServer_{0}_5EB13004-45E6-495E-A570-E8F23EEA73F8", procId.ToInt32)
        End Get
    End Property

    ''' <summary>
    ''' Reports whether reading the named custom document property's value as a string succeeds. Any
    ''' exception, whether the property is missing or its value cannot be read, yields False.
    ''' </summary>
    Private Function DoesCustomDocumentPropertyExist(ByRef ExcelWorkBook As Microsoft.Office.Interop.Excel.Workbook, ByVal name As String) As Boolean
        'Simply try and access a CDP with the passed in name, if it does not exist the accessing the VALUE will cause an error
        Dim result As Boolean = True
        Dim strCDPValue As String
        Try
            strCDPValue = ExcelWorkBook.CustomDocumentProperties(name).value
        Catch ex As Exception
            result = False
        End Try

        Return result

    End Function

    ''' <summary>
    ''' The mapper counts as available when the column-name property exists; the new-column property
    ''' is not checked here.
    ''' </summary>
    Private Function MapperAvailable(ByRef ExcelWorkBook As Microsoft.Office.Interop.Excel.Workbook) As Boolean

        'Simply try and access a CDP on the Workbook that when set indicates the MAPPER was used on the Data Structure, if this CDP does not exist the 
        'RunTime error will show Genie that the MAPPER has not been used on the Data Structure
        Return DoesCustomDocumentPropertyExist(ExcelWorkBook, "EvdaviaMapper_MapColumnName")

    End Function

    ''' <summary>
    ''' Accepts five Open XML formats: add-in, template, macro-enabled template, workbook and
    ''' macro-enabled workbook. Any other format returns False, which RunStartupChecks reports as an
    ''' unsupported format.
    ''' </summary>
    Private Function IsGenieCompatibleFormat(FileFormat As Microsoft.Office.Interop.Excel.XlFileFormat) As Boolean

        Dim blnReturnValue = False
        If FileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLAddIn Then
            blnReturnValue = True
        End If
        If FileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLTemplate Then
            blnReturnValue = True
        End If
        If FileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLTemplateMacroEnabled Then
            blnReturnValue = True
        End If
        If FileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbook Then
            blnReturnValue = True
        End If
        If FileFormat = Microsoft.Office.Interop.Excel.XlFileFormat.xlOpenXMLWorkbookMacroEnabled Then
            blnReturnValue = True
        End If

        Return blnReturnValue
    End Function

    ''' <summary>
    ''' Activation runs the full check, including the load-time ribbon reset, the same as opening a
    ''' workbook.
    ''' </summary>
    Private Sub App_Workbook_Activate(wb As Microsoft.Office.Interop.Excel.Workbook) Handles Application.WorkbookActivate
        Try
            RunStartupChecks(wb, True)
        Catch ex As Exception
        End Try
        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enables or disables the three sheet-dependent buttons together; RunStartupChecks passes
    ''' whether the active sheet was generated by Genie.
    ''' </summary>
    Public Sub ToggleGenieSheet(switch As Boolean)
        Globals.Ribbons.SIRibbon.btnChangeMonth.Enabled = switch
        Globals.Ribbons.SIRibbon.btnWhatIf.Enabled = switch
        Globals.Ribbons.SIRibbon.btnDataSetup.Enabled = switch
    End Sub

    Private Function IsCurrentWorkbookSaved() As Boolean
        ' Tests the active workbook's full name by extension, ignoring case. A name ending in
        ' report.xlsx or REPORT.XLSM gives True, while an unsaved Book1 or an .xlsb file gives
        ' False.
        Return Application.ActiveWorkbook.FullName.ToUpper Like "*.XLSX" Or Application.ActiveWorkbook.FullName.ToUpper Like "*.XLSM"
    End Function

    Private Sub App_Workbook_Open(wb As Microsoft.Office.Interop.Excel.Workbook) Handles Application.WorkbookOpen
        Try

            ' Unlicensing runs before RunStartupChecks and acts on Application.ActiveWorkbook, not
            ' on wb.
            If Not IsCurrentWorkbookSaved() Then
                ''For RDA only, condition where workbook is not licensed
                Global.Evdavia.XLBI.WorkbookInspector.UnlicenseWorkbook(Application.ActiveWorkbook)
            End If

            RunStartupChecks(wb, True)
        Catch ex As Exception
        End Try

        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()
        Catch ex As Exception
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Returns the EOM_INTEGRATION_GUID name's value with quotes and equals signs removed, so a
    ''' stored ="abc" comes back as abc. RangeExists is reset to False and set to True only when the
    ''' name is found. An error while reading names leaves whatever was found up to that point.
    ''' </summary>
    Private Function GetEOMIntegrationGUID(Optional ByRef RangeExists As Boolean = False) As String
        Dim strReturnValue As String = ""
        RangeExists = False

        Try
            Dim excelNames As Microsoft.Office.Interop.Excel.Names = Application.ActiveWorkbook.Names
            Dim excelName As Microsoft.Office.Interop.Excel.Name = Nothing
            For Each excelName In excelNames
                ' Every name is scanned, so if more than one name matches, the last one read wins.
                If "EOM_INTEGRATION_GUID" = excelName.Name Then
                    strReturnValue = excelName.Value
                    strReturnValue = strReturnValue.Replace("""", "")
                    strReturnValue = strReturnValue.Replace("=", "")
                    RangeExists = True
                End If
            Next
        Catch ex As Exception

        End Try

        Return strReturnValue

    End Function

    ''' <summary>
    ''' Reads ENG_BI_EXE_FULL_PATH and falls back to INFO_EXE_SERVER_PATH when the first is missing
    ''' or empty. The raw Value keeps its leading equals sign and quotes, which the theme and help
    ''' loaders strip.
    ''' </summary>
    Private Function GetExecutablePath(Optional ByRef RangeExists As Boolean = False) As String
        Dim strReturnValue As String = ""
        RangeExists = False

        Try
            Try
                strReturnValue = Application.ActiveWorkbook.Names.Item("ENG_BI_EXE_FULL_PATH").Value
            Catch ex As Exception
            End Try
            If String.IsNullOrEmpty(strReturnValue) Then
                strReturnValue = Application.ActiveWorkbook.Names.Item("INFO_EXE_SERVER_PATH").Value
            End If
            ' Reached only when no lookup threw. RangeExists is True if the first name gave a
            ' non-empty value or the fallback name exists. If both fail, the fallback lookup
            ' throws and RangeExists stays False.
            RangeExists = True
        Catch ex As Exception

        End Try

        Return strReturnValue

    End Function

    ''' <summary>
    ''' True when the ENG_BI_REPOS_PATH name can be read; its value is not used. The local
    ''' RangeValue hides the property of the same name, so this lookup leaves the cached theme path
    ''' untouched.
    ''' </summary>
    Private Function DoesBIREPOSRangeExist() As Boolean

        Dim blnReturnVal As Boolean = False

        Try
            Dim RangeValue As String = Application.ActiveWorkbook.Names.Item("ENG_BI_REPOS_PATH").Value
            blnReturnVal = True
        Catch ex As Exception

        End Try

        Return blnReturnVal

    End Function

    ''' <summary>
    ''' This routine is no longer being used as we have departed from the showing/hiding of ribbon buttons for VSTO
    ''' </summary>
    Friend Sub ShowHideRibbonButtons()

    End Sub

    ''' <summary>
    ''' Makes every RibbonButton placed directly in the tab's groups visible. Other control types
    ''' such as menus are left as they are, buttons nested inside menus are not visited, and any
    ''' error stops the scan silently.
    ''' </summary>
    Private Sub ShowAllButtons(ByRef myTab As Microsoft.Office.Tools.Ribbon.RibbonTab)

        Try
            For Each RibbonGroup As Microsoft.Office.Tools.Ribbon.RibbonGroup In myTab.Groups
                If Not RibbonGroup.Items Is Nothing Then
                    For Each RibbonControl As Microsoft.Office.Tools.Ribbon.RibbonControl In RibbonGroup.Items
                        If TypeOf (RibbonControl) Is Microsoft.Office.Tools.Ribbon.RibbonButton Then
                            RibbonControl.Visible = True
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Before a workbook closes, if Genie or distribution content is loaded, closes both wizard
    ''' windows, asks about unsaved changes itself, and resets the ribbon and theme. Cancel sets
    ''' Cancel, so Excel keeps the workbook open and the reset is skipped. Yes saves, and No marks
    ''' the workbook saved so Excel does not ask again.
    ''' </summary>
    Private Sub App_Workbook_BeforeClose(wb As Microsoft.Office.Interop.Excel.Workbook, ByRef Cancel As Boolean) Handles Application.WorkbookBeforeClose

        ' blnSaveAttempted is set just before wb.Save and blnResultFailure just after it, so the
        ' first True with the second False means the error came from the save itself.
        Dim blnSaveAttempted As Boolean = False
        Dim blnResultFailure As Boolean = False
        Dim blnProcessitto As Boolean = True

        Try
            For Each objAddIn As COMAddIn In Application.COMAddIns
                If objAddIn.Description.Contains("BI Generator") Then
                    If objAddIn.Connect Then
                        '' The Addin is Connected - Do Nothing                    
                    End If
                End If
            Next
        Catch ex As Exception
        End Try

        Try

            Dim blnRibbonLoaded As Boolean = False

            ' Any exception while reading the ribbon's Name leaves blnRibbonLoaded False and skips
            ' the close handling.
            Try
                Dim strRibbonName As String = Globals.Ribbons.SIRibbon.Name
                blnRibbonLoaded = True
            Catch ex As Exception

            End Try

            If blnRibbonLoaded Then
                If Globals.Ribbons.SIRibbon.Loaded = True Or Globals.Ribbons.SIRibbon.DistLoaded = True Then
                    If Globals.ThisAddIn.mainWizard IsNot Nothing Then
                        Globals.ThisAddIn.mainWizard.Activate()
                        Globals.ThisAddIn.mainWizard.MustClose = True
                        Globals.ThisAddIn.mainWizard.Close()
                    End If

                    If Globals.ThisAddIn.mainWizardMetro IsNot Nothing Then
                        Globals.ThisAddIn.mainWizardMetro.Activate()
                        Globals.ThisAddIn.mainWizardMetro.MustClose = True
                        Globals.ThisAddIn.mainWizardMetro.Close()
                    End If

                    'If the user wants to save the workbook at this point, then okay.. 
                    If wb.Saved = False Then
                        ' No prompt appears when Excel's alerts are off; the handler then goes
                        ' straight on to the ribbon reset.
                        If Globals.ThisAddIn.Application.DisplayAlerts Then

                            Select Case System.Windows.Forms.MessageBox.Show(String.Format(modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_APPWORKBOOKBEFORECLOSE_SAVE_CHANGES", "Do you want to save the changes you made to '{0}'?"), Convert.ToString(wb.Name)), modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_APPWORKBOOKBEFORECLOSE_SAVE_CHANGES_HEADR", "Microsoft Office Excel"), MessageBoxButtons.YesNoCancel, MessageBoxIcon.Warning)
                                Case DialogResult.Yes
                                    blnSaveAttempted = True
                                    wb.Save()
                                    blnResultFailure = True
                                Case DialogResult.Cancel
                                    Cancel = True
                                    blnProcessitto = False
                                Case DialogResult.No
                                    ' Marking the workbook saved stops Excel from showing its own
                                    ' save prompt after this one.
                                    wb.Saved = True
                            End Select

                        End If
                    End If

                    ' False only after Cancel, so a cancelled close keeps the ribbon, theme and
                    ' drill-down button as they were.
                    If blnProcessitto Then

                        If Not (Globals.Ribbons.SIRibbon) Is Nothing Then
                            If Globals.Ribbons.SIRibbon.Loaded Then
                                Globals.Ribbons.SIRibbon.ToggleNoDocumentLoaded(True)
                                Globals.Ribbons.SIRibbon.Loaded = False
                            End If
                            If Globals.Ribbons.SIRibbon.DistLoaded Then
                                Globals.Ribbons.SIRibbon.grpDistributionSI.Visible = False
                                Globals.Ribbons.SIRibbon.ToggleNoDistDocumentLoaded(True)
                                Globals.Ribbons.SIRibbon.DistLoaded = False
                            End If
                        End If
                        ' Clearing RangeValue here is what lets RunStartupChecks load a theme
                        ' again for the next workbook, even one pointing to the same executable.
                        UnloadTheme()
                        Try
                            Me.btnContextMenuDrillDown.Visible = False
                        Catch ex As Exception

                        End Try

                    End If
                End If
            End If

            ' Runs for every close that got this far without an error, whether or not Genie
            ' content was loaded and including a cancelled close.
            AddInManager.ManageAddInsBasedOnVersion(AddInManager.AddInManagerEvent.BeforeClose)

        Catch ex As Exception

            ' This specific HResult is suppressed only when wb.Save itself threw, that is,
            ' blnSaveAttempted is True while blnResultFailure is still False. Any other error
            ' reaches AppErrorHandler with the message, code and stack trace.
            If blnSaveAttempted And Not blnResultFailure And ex.HResult = -2146827284 Then
                ''Do not display the error.  The known COM error -2146827284 raised after a save attempt
                ''has no effect on the customer, so it is suppressed.
            Else
                AppErrorHandler(ex.Message & ControlChars.CrLf & ex.HResult & ControlChars.CrLf & ex.StackTrace, modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_APPWORKBOOKBEFORECLOSE_WORKBOOK_BEFORE_CLOSE", "Workbook Before Close"))
            End If

        End Try

        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()
        Catch ex As Exception
        End Try
    End Sub

#Region "Assisting Routines called from the Ribbon"

    ''' <summary>
    ''' Creates a new what-if form on each call, places it with PositionWhatIf and shows it
    ''' modelessly.
    ''' </summary>
    Private Sub ShowWhatIf()
        Dim WhatifForm As New MeldeRen.fmWhatIF
        PositionWhatIf(WhatifForm)
        WhatifForm.Show()
    End Sub

    Private Sub PositionWhatIf(ByRef WhatIf As MeldeRen.fmWhatIF)
        Dim left As Double = Application.Left + 30
        ' Left sits 30 units to the right of Excel's left edge. For top, with Excel 800 high and a
        ' form 300 high, the result is 800 - 150 = 650; Excel's own Top is not added.
        Dim top As Double = Application.Height - (WhatIf.Height / 2)
        WhatIf.Location = New System.Drawing.Point(left, top)
    End Sub

    ''' <summary>
    ''' Creates a fresh 122 by 122 popup and stores it in fmPopup so PositionPopup can move it. It
    ''' is placed relative to the Excel application because no window is passed.
    ''' </summary>
    Private Sub ShowPopup()
        Me.fmPopup = New MeldeRen.fmPopup
        Me.fmPopup.Width = 122
        Me.fmPopup.Height = 122
        Dim DockToExcelWindow As Excel.Window = Nothing
        PositionPopup(DockToExcelWindow)
        Me.fmPopup.Show()
    End Sub

    Private fmPopup As MeldeRen.fmPopup

    Private Sub PositionPopup(Optional ByRef Window As Excel.Window = Nothing)
        Dim OffSet As Double = 20
        Dim Wiggle As Double = 100
        Dim left As Double
        Dim top As Double
        If IsNothing(Window) Then
            ' Each coordinate is size - (122 + 20) + 100, which is size - 42; with Excel 1000
            ' wide, left is 958.
            left = Application.Width - (122 + OffSet) + Wiggle
            top = Application.Height - (122 + OffSet) + Wiggle
        Else
            left = Window.Width - (122 + OffSet) + Wiggle
            top = Window.Height - (122 + OffSet) + Wiggle
        End If

        Me.fmPopup.Location = New System.Drawing.Point(left, top)
    End Sub


    Private Function IsEvdaviaGeneratedDocument() As Boolean

        ''We should be able to use the Custom Document Properties object and if the CDP is present then we're good to go, we don't really need the Macro.

        Return True
    End Function

#End Region

#Region "Configuration"

    ''' <summary>
    ''' On shutdown, the add-in manager is told about the Shutdown event. Two collection passes then
    ''' run, so objects freed by the first pass's finalizers can be reclaimed by the second.
    ''' </summary>
    Private Sub ThisAddIn_Shutdown(sender As Object, e As EventArgs) Handles Me.Shutdown

        For Each objBridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
        Next

        AddInManager.ManageAddInsBasedOnVersion(AddInManager.AddInManagerEvent.Shutdown)

        Try
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.Collect()
            GC.WaitForPendingFinalizers()
            GC.WaitForFullGCComplete()
        Catch ex As Exception
        End Try

    End Sub




    ''' <summary>
    ''' This function will determine if the helpfile exists.
    ''' </summary>
    ''' <param name="Path"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function AttemptLoadHelpfile(Path As String) As Boolean

        ''Default to False (file does not exist.)
        Dim blnReturnVal As Boolean = False

        Try
            If Not String.IsNullOrEmpty(Path) Then
                Path = Path.Replace("""", "")
                Path = Path.Replace("=", "")
                ' Drops the last path segment: an executable path such as C:\App\Tool.exe gives
                ' C:\App, while a folder path ending in a separator keeps the folder itself. A
                ' path with no separator throws, and the method returns False.
                Path = Path.Substring(0, Path.LastIndexOf(IO.Path.DirectorySeparatorChar))

                ' Excel-only mode uses the bridge's language in lowercase; otherwise the code from
                ' GetLanguageCode is used as returned, without lowercasing.
                If Me.IsExcelOnlyMode Then
                    Path = IO.Path.Combine(Path, "BIRES", "Help", Me.LanguageCode.ToLower())
                Else
                    Path = IO.Path.Combine(Path, "BIRES", "Help", modResource.GetLanguageCode())
                End If


                If Directory.Exists(Path) Then

                    ' Only the exact fixed .chm name is searched for. On success HelpFilePath is
                    ' set; otherwise it keeps any earlier value.
                    Dim ConfigFiles() As String = Directory.GetFiles(Path, "Evdavia.chm")
                    If ConfigFiles.Count > 0 Then
                        GetFileNameFromPath(ConfigFiles(0))
                        ''The file exists.
                        Me.HelpFilePath = ConfigFiles(0)
                        blnReturnVal = True
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Return blnReturnVal

    End Function

    ''' <summary>
    ''' Looks for the same help file under the add-in's own folder rather than beside the
    ''' executable; the concatenation relies on BaseDirectory ending in a separator. Outside
    ''' excel-only mode, the language comes from Excel rather than from GetLanguageCode.
    ''' </summary>
    Private Function AttemptLoadHelpfileMetro() As Boolean

        ''Default to False (file does not exist.)
        Dim blnReturnVal As Boolean = False

        Try
            Dim Path As String = System.AppDomain.CurrentDomain.BaseDirectory

            If Me.IsExcelOnlyMode Then
                Path += "BIRES\Help\" + Me.LanguageCode.ToLower()
            Else
                Path += "BIRES\Help\" + modResource.GetLanguageCodeFromExcel().ToLower()
            End If


            If Directory.Exists(Path) Then

                Dim ConfigFiles() As String = Directory.GetFiles(Path, "Evdavia.chm")
                If ConfigFiles.Count > 0 Then
                    GetFileNameFromPath(ConfigFiles(0))
                    ''The file exists.
                    Me.HelpFilePathMetro = ConfigFiles(0)
                    blnReturnVal = True
                End If
            End If


        Catch ex As Exception

        End Try

        Return blnReturnVal

    End Function

    ''' <summary>
    ''' Finds the first .dat file in the add-in's BIRES folder whose name starts with CONFIG in any
    ''' letter case, and stores its path in ConfigFilePath.
    ''' </summary>
    Private Function AttemptLoadConfigFile(Path As String) As Boolean

        ''Default to False (file does not exist.)
        Dim blnReturnVal As Boolean = False

        Try
            If Not String.IsNullOrEmpty(Path) Then
                Path = Path.Replace("""", "")
                Path = Path.Replace("=", "")
                ' Called with BaseDirectory, which ends in a separator, so this trim keeps the
                ' add-in folder itself.
                Path = Path.Substring(0, Path.LastIndexOf(IO.Path.DirectorySeparatorChar))
                Path = IO.Path.Combine(Path, "BIRES")
                If Directory.Exists(Path) Then
                    ''Load the Config File
                    ''Attempt to find any file with a dat extension, starting with Config
                    Dim ConfigFiles() As String = Directory.GetFiles(Path, "*.dat")
                    ' Left returns the whole name when it is shorter than six characters, so a
                    ' short name fails the test instead of throwing. With no matching file, the
                    ' method returns False and leaves ConfigFilePath unchanged.
                    If ConfigFiles.Count > 0 Then
                        ''The file exists.
                        For Each ConfigFile In ConfigFiles
                            ''Is it starting with Config?
                            If Left(GetFileNameFromPath(ConfigFile), 6).ToUpper = "CONFIG" Then
                                Me.ConfigFilePath = ConfigFile
                                blnReturnVal = True
                                Exit For
                            End If
                        Next
                    End If
                End If
            End If

        Catch ex As Exception

        End Try

        Return blnReturnVal

    End Function

    ''' <summary>
    ''' Try and load X3 specific settings from the config file.
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub LoadX3ConfigFile()
        Try

            ' Both flags are cleared first, so a missing config file, or a line whose value is not
            ' 1, leaves X3 and dev mode off.
            Me.IsX3Mode = False
            ''We don't really care if we are loading the evdaviabeta.exe or evdavia.exe process, in X3 everything is based on the location of the running executable
            ''so load relative to the executable call

            ''Default everything off
            Me.IsDevMode = False

            Dim strStartupPath As String = System.AppDomain.CurrentDomain.BaseDirectory

            ''Load the configuration file.
            AttemptLoadConfigFile(strStartupPath)

            ' ConfigFilePath is not cleared when no config file is found, so it may still hold a
            ' value from an earlier call; the existence check is what decides whether reading
            ' happens.
            If Not Me.ConfigFilePath Is Nothing And Not String.IsNullOrWhiteSpace(Me.ConfigFilePath) And System.IO.File.Exists(Me.ConfigFilePath) Then
                Using srReader As New StreamReader(Me.ConfigFilePath)
                    Dim strLines() As String = srReader.ReadToEnd().Split(Environment.NewLine)
                    ' The IsX3 test comes first, so a line that mentions both keys sets only X3
                    ' mode. Contains is case-sensitive.
                    For Each strLine As String In strLines
                        ''Check if the line contains [IsX3]
                        If strLine.Contains("IsX3") Then
                            ''This line contains the value indicating whether X3 mode is on or not.
                            Dim arrValue() As String = strLine.Split(CChar("="))
                            ' Only the text after the first equals sign is compared, and it must
                            ' equal 1 exactly. Spaces around the equals sign, or a value such as
                            ' true, leave the mode off.
                            If arrValue.Length > 1 Then
                                If arrValue(1) = "1" Then
                                    Me.IsX3Mode = True
                                End If
                            End If

                        ElseIf strLine.Contains("IsDevMode") Then
                            ''This line contains the value indicating whether dev mode is on or not.
                            Dim arrValue() As String = strLine.Split(CChar("="))
                            If arrValue.Length > 1 Then
                                If arrValue(1) = "1" Then
                                    Me.IsDevMode = True
                                End If
                            End If
                        End If
                    Next
                End Using
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Uses the one-based Worksheets collection of the active workbook. On any error it reports
    ''' through AppErrorHandler and returns an empty string.
    ''' </summary>
    Public Function GetFirstSheetName() As String
        ''Returns the name of the first sheet in the workbook. The caller is responsibe
        ''for determining if the workbook is a "Genie" workbook or not.
        Dim strReturnValue As String = ""

        Try
            strReturnValue = Globals.ThisAddIn.Application.ActiveWorkbook.Worksheets.Item(1).Name
        Catch ex As Exception
            AppErrorHandler(ex.Message, modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_GETFIRSTSHEETNAME_GET_SHEET_NAME", "Get Sheet Name"))
        End Try
        Return strReturnValue
    End Function

    ''' <summary>
    ''' Runs drill-down only for workbooks not produced by an older version; for older ones nothing
    ''' happens and no message is shown.
    ''' </summary>
    Public Sub ExecuteDrillDown()
        Try

            If Not AddInManager.IsWorkbookGeneratedByOldVersion Then
                ExecuteDrillDownSepThread()
            End If

        Catch ex As Exception
            AppErrorHandler(ex.Message, modResource.GetResValue("EVDAVIAWIZARD_THISADDIN_EXECUTEDRILLDOWN_DRILL_DOWN2", "Drill Down"))
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the calling thread. The drill component is given Excel's language before it drills
    ''' on the active workbook.
    ''' </summary>
    Public Sub ExecuteDrillDownSepThread()
        Dim obj_Events As PLDRILL.CEvents = New PLDRILL.CEvents
        If Not obj_Events Is Nothing Then
            Dim lang As String = modResource.GetLanguageCodeFromExcel()
            obj_Events.Init_Class_Lang(lang)
            obj_Events.ReportTools_Drill(Globals.ThisAddIn.Application.ActiveWorkbook)
        End If
        obj_Events = Nothing
    End Sub

    ''' <summary>
    ''' Sends the current layout list to each registered bridge; GetLayoutList is called once per
    ''' bridge.
    ''' </summary>
    Public Sub UpdateIntegrationLayouts()
        For Each objbridge As IExcelIntegrator In Globals.ThisAddIn.ExcelBridges
            objbridge.RibbonUI.LayoutsChanged(GetLayoutList())
        Next
    End Sub

    ''' <summary>
    ''' In RDA mode only, asks the bridge client to refresh the layouts. Any failure is read from
    ''' the client's Error property and rethrown here: a timeout is replaced by the error from
    ''' GetRDABridgeTimeOutError, any other error is rethrown as is, and both end in
    ''' AppErrorHandler2.
    ''' </summary>
    Public Sub UpdateLayoutsList()
        If IsRDAMode() Then
            Try

                Dim objBridge As New ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient
                objBridge.UpdateLayoutsList()
                If objBridge.Error IsNot Nothing Then
                    If TypeOf (objBridge.Error) Is TimeoutException Then
                        Throw GetRDABridgeTimeOutError()
                    Else
                        Throw objBridge.Error
                    End If
                End If
            Catch ex As Exception
                AppErrorHandler2(ex, modResource.GetResValue("ERROR_OCCURRED_BTNSHOWTASKPANE_CLICK", "Error Occurred"))
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs the delegate synchronously through the calling thread's dispatcher and returns whatever
    ''' the delegate returns. CurrentDispatcher creates a dispatcher if the thread has none, so the
    ''' work never moves to another thread.
    ''' </summary>
    Public Shared Function Invoke(ByVal toInvoke As [Delegate]) As Object
        Return System.Windows.Threading.Dispatcher.CurrentDispatcher.Invoke(toInvoke)
    End Function

#End Region

End Class
