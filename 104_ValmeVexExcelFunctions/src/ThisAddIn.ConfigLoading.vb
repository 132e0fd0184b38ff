Imports System.Collections.Generic
Imports System.Configuration
Imports System.ComponentModel
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Threading
Imports System.Windows.Forms
Imports SIREPORTINGLib
Imports System.Windows.Forms.Application
Imports ExcelDna.Integration
Imports ExcelDna.Integration.CustomUI
Imports Office = Microsoft.Office.Core
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Resources
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Xml
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.UI
Imports ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Consolidation

Partial Public Class ThisAddIn
    Private Shared Function ReplaceI8NVariables(configXML As String) As String
        Dim newConfigXML As String = configXML
        ' Check we have a configuration string containing variables
        If Not _app Is Nothing AndAlso Not String.IsNullOrEmpty(newConfigXML) Then
            ' Check for the list separator variable
            newConfigXML = newConfigXML.Replace("@@I8N_LISTSEPARATOR@@", _app.International(Microsoft.Office.Interop.Excel.XlApplicationInternational.xlListSeparator))
        End If

        ' Return the updated config XML equals the original if the _app is not set.
        Return newConfigXML
    End Function

    Private Shared Sub LoadReportingAssembliesAndTheirConfigurations()
        Dim lstMethods As New List(Of MethodInfo)
        Dim lstNewAccountsMethods As New List(Of MethodInfo)
        Dim xllDirectory As IO.DirectoryInfo = New IO.FileInfo(ExcelDnaUtil.XllPath).Directory
        Dim xllFolderPath = xllDirectory.FullName
        Dim assemblyFilePaths As String() = IO.Directory.GetFiles(xllFolderPath, "*.dll")

        If assemblyFilePaths Is Nothing OrElse assemblyFilePaths.Length = 0 Then Exit Sub
        For Each raFilePath In assemblyFilePaths
            ' Only the "dll" letters are dropped and the dot is kept. For example, "Foo.dll"
            ' gives "Foo.rdaconfig" here and "Foo.dat" below.
            Dim configFilePath As String = raFilePath.Substring(0, raFilePath.Length - 3) & "rdaconfig"
            Dim defaultResourceFilePath As String = raFilePath.Substring(0, raFilePath.Length - 3) & "dat"

            ' An assembly is only considered when both its .rdaconfig and .dat companions
            ' exist. Otherwise it is skipped without any message.
            If IO.File.Exists(configFilePath) AndAlso IO.File.Exists(defaultResourceFilePath) Then

                Dim configFileContent As String
                Dim rdaConfig As RDAConfiguration

                Try
                    ' Load the config file
                    configFileContent = IO.File.ReadAllText(configFilePath)

                    ' Load the resource
                    If IO.File.Exists(defaultResourceFilePath) Then
                        Dim fInfoDefaultResourceFile = New IO.FileInfo(defaultResourceFilePath)
                        Dim resourceSetFilename As String = fInfoDefaultResourceFile.Name
                        Dim stringResourceLoader As New StringResourceLoader()
                        Dim languageFolderName As String = GetLanguageCodeFromExcel()
                        ' The language file has the same name as the default resource but sits
                        ' in a subfolder named after Excel's language code, for example a "de"
                        ' subfolder of the xll folder. When that file is absent, the default
                        ' .dat file is loaded under "en".
                        Dim languageResourceFilePath As String = IOUtilities.WrapPath(xllFolderPath) & languageFolderName & "\" & resourceSetFilename

                        If IO.File.Exists(languageResourceFilePath) Then
                            ' Load languageFolderName specific resource file for the current language.
                            IntegratedStringResourceTable.Load(languageFolderName, stringResourceLoader.GetStringsFromCSVResourceFile(languageResourceFilePath))
                        Else
                            ' There is no resource for the current language (do default)
                            IntegratedStringResourceTable.Load("en", stringResourceLoader.GetStringsFromCSVResourceFile(defaultResourceFilePath))

                        End If
                    End If


                    ' Replace I8N variables in the config file contents
                    configFileContent = ReplaceI8NVariables(IntegratedStringResourceTable.ReplaceTemplateStringResourceID(IO.File.ReadAllText(configFilePath)))

                    ' Create the config class from the file's contents
                    rdaConfig = RDAConfiguration.LoadFromString(configFileContent)
                Catch ex As Exception

                    ' A failure in the resource or config step reports the error and skips
                    ' this assembly entirely, so nothing from it is stored or registered.
                    HandleError(New Exception("Couldn't load config file " & configFilePath & vbNewLine & "Error: " & ex.Message, ex))

                    Continue For
                End Try

                Dim rdaAssembly As Assembly

                Try
                    rdaAssembly = Assembly.LoadFile(raFilePath)
                Catch ex As Exception
                    ' An assembly that cannot be loaded is skipped without reporting an error.
                    Continue For
                End Try

                ' The last four characters (".dll") are removed below, so "Foo.dll" becomes
                ' the config name "Foo".
                Dim rdaName As String = New IO.FileInfo(raFilePath).Name

                ' Strip off the file extension
                rdaName = rdaName.Substring(0, rdaName.Length - 4)

                ' Clear the methods list
                lstMethods.Clear()

                Dim rdaTypes As Type() = rdaAssembly.GetTypes
                Dim bFound As Boolean = False
                Dim foundTreeClass As Type = Nothing
                Dim foundMissingAccountsClass As Type = Nothing
                Dim foundNewAccountsClass As Type = Nothing
                Dim newAccountsFormulas As List(Of String) = New List(Of String)
                ' Find the methods or Reporting trees
                For Each rdaType As Type In rdaTypes
                    ' For each interface, only the first type in the assembly that implements
                    ' it is kept. The interface is matched by its simple name.
                    If foundTreeClass Is Nothing AndAlso rdaType.GetInterface(GetType(IReportingTreeConfiguration).Name) IsNot Nothing Then
                        foundTreeClass = rdaType
                    End If
                    If foundMissingAccountsClass Is Nothing AndAlso rdaType.GetInterface(GetType(IMissingAccountsConfiguration).Name) IsNot Nothing Then
                        foundMissingAccountsClass = rdaType
                    End If
                    If foundNewAccountsClass Is Nothing AndAlso rdaType.GetInterface(GetType(INewAccountsConfiguration).Name) IsNot Nothing Then
                        foundNewAccountsClass = rdaType
                    End If

                    ' Only types whose immediate base is FinancialReportingBase are scanned.
                    ' Deeper subclasses are not picked up.
                    If Not rdaType.BaseType Is Nothing AndAlso rdaType.BaseType Is GetType(FinancialReportingBase) Then
                        If Not bFound Then
                            ' The assembly bytes are loaded into the current domain at most
                            ' once per file, on the first matching type.
                            AppDomain.CurrentDomain.Load(IO.File.ReadAllBytes(raFilePath))
                            bFound = True
                        End If
                        ' Get the methods of the class (bound to the FinancialReportingBase class)
                        Dim classMethods As MethodInfo() = rdaType.GetMethods(BindingFlags.DeclaredOnly Or BindingFlags.Public Or BindingFlags.Static)
                        For Each classMethod In classMethods
                            ' Check for Attributes showing that it is a function we need to manipulate
                            Dim excelFuncAtts = classMethod.GetCustomAttributes(GetType(ExcelFunctionAttribute), False)
                            ' A method counts only when it is public, static, declared on the
                            ' type itself and carries ExcelFunctionAttribute.
                            If Not excelFuncAtts Is Nothing AndAlso excelFuncAtts.Length <> 0 Then
                                ' Add to the kept functions list
                                Dim newAccountAtts = classMethod.GetCustomAttributes(GetType(GLMasterDetailBlockFunctionAttribute), False)
                                ' Methods flagged as GL master-detail block functions are
                                ' still registered normally. Their names are also recorded per
                                ' config.
                                If Not newAccountAtts Is Nothing AndAlso newAccountAtts.Length > 0 Then
                                    newAccountsFormulas.Add(classMethod.Name)
                                End If
                                lstMethods.Add(classMethod)
                            End If
                        Next
                    End If
                Next
                ' If any functions were found
                If lstMethods.Count > 0 Then
                    ' Store here
                    mlstRDAConfigNames.Add(rdaName)
                    ' These parallel lists must always be appended together so that index i
                    ' refers to the same assembly in each one. The lookup by IndexOf on
                    ' mlstRDAConfigs is then used to read mlstRDAConfigNames.
                    mlstRDAConfigs.Add(rdaConfig)
                    mlstRDAConfigFilePaths.Add(configFilePath)
                    mlstRDAConfigDefaultResourceFilePaths.Add(defaultResourceFilePath)
                    mlstRDAConfigReportingTreeConfigurationClasses.Add(foundTreeClass)
                    mlstMissingAccountsConfigurationClasses.Add(foundMissingAccountsClass)
                    mlstNewAccountsConfigurationClasses.Add(foundNewAccountsClass)
                    mlstNewAccountsFormulasPerConfig.Add(newAccountsFormulas)
                    ' Put the list in the dictionary here
                    If DoesRDAConfigExistInVersion1Point2IfInstalled(configFilePath) Then
                        ' This Config already exists in version 1.2, so add it to this list.
                        mlstRDAConfigNamesWithConfigsInVersion1Point2.Add(rdaName)
                    End If

                    If Not mdictFunctionsPerConfig.ContainsKey(rdaName) Then
                        mdictFunctionsPerConfig.Add(rdaName, New List(Of MethodInfo))
                    End If
                    Dim upperFunctionName As String
                    ' Register the retained functions
                    For Each classMethod In lstMethods
                        ' Names are upper-cased so that clashes between assemblies are
                        ' detected regardless of case.
                        upperFunctionName = classMethod.Name.ToUpper()
                        ' Methods are copied into the per-config list, so clearing lstMethods
                        ' for the next assembly does not affect what is stored here.
                        mdictFunctionsPerConfig(rdaName).Add(classMethod)
                        If Not mdictMulitpleVersionFunctions.ContainsKey(upperFunctionName) Then
                            mdictMulitpleVersionFunctions.Add(upperFunctionName, New List(Of String))
                        End If
                        mdictMulitpleVersionFunctions(upperFunctionName).Add(rdaName)
                        ' Once a function name is seen in a second assembly, every assembly
                        ' sharing that name goes into the deferred set, including the one that
                        ' was scanned first. For example, if A and B both export GLBALANCE,
                        ' both are deferred and neither is registered at startup.
                        If mdictMulitpleVersionFunctions(upperFunctionName).Count > 1 Then
                            For Each rdaName1 In mdictMulitpleVersionFunctions(upperFunctionName)
                                If Not mhstDeferLoadConfigs.Contains(rdaName1) Then ' Make sure we haven't already added this function for the potential delayed load
                                    mhstDeferLoadConfigs.Add(rdaName1)
                                End If
                            Next
                        End If
                        ' When several configs define the same function, the first assembly
                        ' scanned owns the lookup entry.
                        If Not mdictRDAFunctionToConfigLookup.ContainsKey(upperFunctionName) Then
                            mdictRDAFunctionToConfigLookup.Add(upperFunctionName, rdaConfig)
                        End If
                    Next

                End If

            End If

        Next
        ' workout which config if the method is in more than one Fn version and add then to loadable
        For Each rda In mdictFunctionsPerConfig.Keys
            ' Only assemblies with no clashing function names are registered here. Deferred
            ' ones are registered later, one config at a time, when a workbook belonging to
            ' them becomes active.
            If Not mhstDeferLoadConfigs.Contains(rda) Then ExcelIntegration.RegisterMethods(mdictFunctionsPerConfig(rda))
        Next

    End Sub
    Private Shared Function DoesRDAConfigExistInVersion1Point2IfInstalled(rdaConfigFilePath As String) As Boolean
        Dim xllDirectory As IO.DirectoryInfo = New IO.FileInfo(ExcelDnaUtil.XllPath).Directory
        Dim xllFolderPath = xllDirectory.FullName
        ' The sibling folder path is derived by replacing the folder name. If the path
        ' contains no "SIExcelFunctions", it is unchanged and the check finds this config file
        ' itself, so the result is True.
        Dim versionOnePointTwoFolderPath = xllFolderPath.Replace("SIExcelFunctions", "BIExcelFunctions1.1")

        ' Configs are matched by file name only, not by content.
        Return IO.File.Exists(Path.Combine(versionOnePointTwoFolderPath, New IO.FileInfo(rdaConfigFilePath).Name))
    End Function

    ''' <summary>
    ''' When an multi configuration exists and this workbook belongs to that RDA configuration, store the RDA config so that the required functions can be loaded.
    ''' </summary>
    Private Shared Function LoadTheMatchingConfigForCurrentWorkbookIfItBelongsToAMultiConfig() As Boolean

        ' With no active workbook there is nothing to match, so no deferred functions are
        ' registered.
        If _app.ActiveWorkbook Is Nothing Then Return False
        Dim loadedConfig As Boolean = False
        Dim rdaConfigForActiveWorkbook = GetRDAConfigurationForWorkbook(_app.ActiveWorkbook)
        If Not rdaConfigForActiveWorkbook Is Nothing Then
            Dim rdaConfigIndex As Integer = mlstRDAConfigs.IndexOf(rdaConfigForActiveWorkbook)
            Dim rdaConfigName As String = mlstRDAConfigNames(rdaConfigIndex)
            ' Only a deferred config is registered here. Non-deferred configs were already
            ' registered at startup and must not be registered twice.
            If mhstDeferLoadConfigs.Contains(rdaConfigName) AndAlso mdictFunctionsPerConfig.ContainsKey(rdaConfigName) Then
                mstrRDAMultiVersionConfig_ActiveConfig = rdaConfigName
                ' Register the specific methods for this config here
                ExcelIntegration.RegisterMethods(mdictFunctionsPerConfig(rdaConfigName))
                loadedConfig = True
            End If
        End If
        Return loadedConfig
    End Function

    Private Shared Sub SetupReloadInfoTempFilePath()
        ' The file name includes the process id, so separate Excel instances never read or
        ' delete each other's reload requests.
        mstrReloadInfoTempFilePath = Path.Combine(Path.GetTempPath(), "RDA_reload_17e133d4-4395-4a13-9435-b6b5b1af061d_" + Process.GetCurrentProcess().Id.ToString() + ".tmp")
    End Sub

    Private Shared Function TryCreateFile(filePath As String, content As String) As Boolean
        Dim i As Integer = 1

        ' There are two attempts with a 10 ms pause after each failure. False is returned only
        ' when both writes fail.
        Do While i <= 2

            Try
                File.WriteAllText(filePath, content)
                Return True
            Catch ex As Exception
                Threading.Thread.Sleep(10)
            End Try

            i += 1
        Loop

        Return False
    End Function

    Private Shared Function TryReadFile(filePath As String) As String
        Dim i As Integer = 1

        ' Two attempts are made with no pause between them. An empty string means the file is
        ' missing or unreadable, and callers treat that as no request.
        Do While i <= 2

            Try

                If File.Exists(filePath) Then
                    Return File.ReadAllText(filePath)
                End If

            Catch ex As Exception
            End Try

            i += 1
        Loop

        Return ""
    End Function

    Private Shared Function TryDeleteFile(filePath As String) As Boolean
        Dim i As Integer = 1

        Do While i <= 2

            Try

                ' A missing file returns False at once without retrying. Only a failed delete
                ' is retried.
                If File.Exists(filePath) Then
                    File.Delete(filePath)
                    Return True
                Else
                    Return False
                End If

            Catch ex As Exception
                Threading.Thread.Sleep(10)
            End Try

            i += 1
        Loop

        Return False
    End Function

    ''' <summary>
    ''' Application_OnTime event handler.
    ''' It will trigger the load of an awaiting multi-configured workbook.
    ''' </summary>
    Private Shared Sub TriggerLoadForAnyAwaitingMultiConfigWorkbook()
        Dim reloadInfoContent As String = TryReadFile(mstrReloadInfoTempFilePath)
        Dim rdaConfigFuncToLoadLoad As String = ""
        Dim reloadFunctionWorkbookName As String = ""
        Dim funcWorkbookName As String = ""

        ' The reload file is deleted before its content is validated, so each request is used
        ' at most once, even when it turns out to be invalid.
        TryDeleteFile(mstrReloadInfoTempFilePath)

        ' Check some content exists for the reload
        If (Not String.IsNullOrEmpty(reloadInfoContent)) Then


            ' The expected content is exactly two CRLF-separated lines: the config name, then
            ' the workbook name. For example, "CfgA" & vbCrLf & "Book1.xlsx" gives two parts.
            ' A trailing CRLF gives three parts, and the request is ignored.
            Dim parts As String() = Split(reloadInfoContent, vbCrLf)

            ' Validate that there is the correct number of parts in the content
            If parts IsNot Nothing AndAlso parts.Length = 2 Then
                rdaConfigFuncToLoadLoad = parts(0)
                reloadFunctionWorkbookName = parts(1)
            End If
        End If

        Try
            ' With no active workbook this throws. The name stays empty, and that blocks the
            ' reload below.
            funcWorkbookName = _app.ActiveWorkbook.Name
        Catch ex As Exception
            'Do nothing.
        End Try

        ' Check everything is OK.
        If (
           (Not String.IsNullOrEmpty(rdaConfigFuncToLoadLoad)) AndAlso
           (Not String.IsNullOrEmpty(reloadFunctionWorkbookName)) AndAlso
           (Not String.IsNullOrEmpty(funcWorkbookName)) AndAlso
           (funcWorkbookName = reloadFunctionWorkbookName) AndAlso
           (mhstDeferLoadConfigs.Contains(rdaConfigFuncToLoadLoad)) AndAlso
           (mdictFunctionsPerConfig.ContainsKey(rdaConfigFuncToLoadLoad)) AndAlso
           (Not _app Is Nothing) AndAlso (Not _app.ActiveWorkbook Is Nothing)) Then

            ' Now, do the actual load in a new thread so 
            ' as not to trigger the On-Time recursively.

            ' This will ensure that the Excel UI is responsive and the progress indicator updates show.
            Dim multiVersionConfigWorkbookActivateThreadStart As New ThreadStart(
                Sub()
                    Dim multiVersionConfigWorkbookActivateDelegate = Function() BeginActivateTaskPaneForMultiVersionConfig()
                    multiVersionConfigWorkbookActivateDelegate.Invoke()
                End Sub)

            ' The load runs on a separate thread so the OnTime handler returns first. The work
            ' is then marshalled back to the UI thread and queued as a macro.
            Dim multiVersionConfigWorkbookActivateThread As New Threading.Thread(multiVersionConfigWorkbookActivateThreadStart)
            multiVersionConfigWorkbookActivateThread.Start()


        End If

    End Sub


    Private Shared Function BeginActivateTaskPaneForMultiVersionConfig() As Boolean

        ' Ensure accessing RDA from the UI thread.
        Dim dispatchDelegate As New MultiVersionConfigWorkbookActivateDelegate(AddressOf ActivateTaskPaneForMultiVersionConfig)
        ' Control.Invoke blocks the calling worker thread until the UI thread that owns the
        ' panel has run the delegate.
        CType(_ctpInvoker.ContentControl, Panel).Invoke(dispatchDelegate)

        Return True
    End Function

    Private Shared Sub TriggerWorkbookActivateForMultiConfig(wb As Microsoft.Office.Interop.Excel.Workbook, originalInteractiveState As Boolean)

        Try
            ' Trigger the normal workbook activate event.
            WorkbookActivated(wb, False)

            'Trigger a global recalculate of the workbook.
            _app.Calculate()
        Catch ex As Exception
            ' The exception is rethrown unchanged. The Finally block still restores
            ' Interactive whether or not the activation succeeds.
            Throw
        Finally
            ' restore states.
            _app.Interactive = originalInteractiveState
        End Try
    End Sub

    Private Shared Function ActivateTaskPaneForMultiVersionConfig() As Boolean
        ' The state is captured before Interactive is switched off. It is restored in the
        ' Finally block of TriggerWorkbookActivateForMultiConfig, or here if queuing the macro
        ' throws.
        Dim capturedState = _app.Interactive 'Flag this workbook as interactive = False. Restore to the original state when we're done with this workbook.
        Try
            _app.Interactive = False
            ' QueueAsMacro returns before the callback runs, so Interactive stays False until
            ' the queued activation completes.
            ExcelAsyncUtil.QueueAsMacro(
                Sub()
                    ' Now we're in an Excel mandated context... do the workbook activation.
                    ' The call for the workbook activation will flag this workbook as interactive = False as soon as it knows the current workbook is a RDA workbook.
                    TriggerWorkbookActivateForMultiConfig(_app.ActiveWorkbook, capturedState)
                End Sub)
        Catch ex As Exception
            _app.Interactive = capturedState
            Throw
        End Try

        Return True
    End Function

    Private Shared Function IsRDA1ShowTaskPaneThere() As Boolean
        Dim foundTaskPane As Boolean : foundTaskPane = False

        Dim rdaTaskPaneMenuCaption = "Report Designer Add-in"
        For Each ctrl In _app.CommandBars(1).Controls()
            ' The other menu is recognised by its fixed caption and an empty tag. This
            ' add-in's own menu always carries the tag value set in AddShowTaskPaneMenu.
            If ctrl.Caption = rdaTaskPaneMenuCaption AndAlso TypeOf (ctrl) Is Office.CommandBarPopup AndAlso (CType(ctrl, Office.CommandBarPopup).Tag Is Nothing OrElse CType(ctrl, Office.CommandBarPopup).Tag = "") Then
                foundTaskPane = True
                Exit For
            End If
        Next
        Return foundTaskPane
    End Function

    Private Shared Sub SetRDA1ShowTaskPaneMenuVisibilityIfItIsThere(visible As Boolean)
        Dim rdaTaskPaneMenuCaption = "Report Designer Add-in"
        For Each ctrl In _app.CommandBars(1).Controls()
            If ctrl.Caption = rdaTaskPaneMenuCaption AndAlso TypeOf (ctrl) Is Office.CommandBarPopup AndAlso (CType(ctrl, Office.CommandBarPopup).Tag Is Nothing OrElse CType(ctrl, Office.CommandBarPopup).Tag = "") Then
                CType(ctrl, Office.CommandBarPopup).Visible = visible
            End If
        Next
    End Sub

    Private Shared Sub SetMyShowTaskPaneMenuVisibilityIfItIsThere(visible As Boolean)
        Dim rdaTaskPaneMenuCaption = StringResourceTable.GetStringByResourceID("LABEL_EXCEL_ADDINSMENU_RDA_TITLE")
        For Each ctrl In _app.CommandBars(1).Controls()
            ' Only the menu carrying this add-in's tag is affected. An untagged menu with the
            ' same caption is left alone.
            If ctrl.Caption = rdaTaskPaneMenuCaption AndAlso TypeOf (ctrl) Is Office.CommandBarPopup AndAlso CType(ctrl, Office.CommandBarPopup).Tag IsNot Nothing AndAlso (CType(ctrl, Office.CommandBarPopup).Tag = SHOWTASKPANE_MENU_ID) Then
                CType(ctrl, Office.CommandBarPopup).Visible = visible
            End If
        Next
    End Sub

    Private Shared Sub AddShowTaskPaneMenu()

        Dim foundExistingMenus As Boolean : foundExistingMenus = False

        Dim rdaTaskPaneMenuCaption = StringResourceTable.GetStringByResourceID("LABEL_EXCEL_ADDINSMENU_RDA_TITLE")

        For Each ctrl In _app.CommandBars(1).Controls()
            ' If the FinancialReporting Menu has already been created, but in a hidden state
            If ctrl.Caption = rdaTaskPaneMenuCaption AndAlso (TypeOf (ctrl) Is Office.CommandBarPopup) Then
                ' But it has no tag, then we do not want to set it to visible. Instead create a new Financial Reporting taskpane to distinguish it from the version 1 taskpane. ' Do this to ensure we don't overwrite Version 1's Financial Reporting Menu.
                If CType(ctrl, Office.CommandBarPopup).Tag Is Nothing OrElse CType(ctrl, Office.CommandBarPopup).Tag = "" Then
                    ' An untagged popup with the same caption belongs to the other menu. It is
                    ' left hidden, and the search continues for a tagged one.
                    foundExistingMenus = False
                Else
                    ' If the new Financial Reporting Menu exists, setting it's visibility to True.
                    If CType(ctrl, Office.CommandBarPopup).Tag IsNot Nothing AndAlso (CType(ctrl, Office.CommandBarPopup).Tag = SHOWTASKPANE_MENU_ID) Then
                        foundExistingMenus = True
                        CType(ctrl, Office.CommandBarPopup).Visible = True
                        Exit For
                    End If
                End If

            End If
        Next

        ' A new popup is created with the tag so that later searches can tell it apart from
        ' the untagged menu.
        If Not foundExistingMenus Then
            Dim mnuNewMenuPopup As Office.CommandBarPopup = CType(_app.CommandBars(1).Controls().Add(Office.MsoControlType.msoControlPopup), Office.CommandBarPopup)
            mnuNewMenuPopup.Caption = rdaTaskPaneMenuCaption
            mnuNewMenuPopup.Tag = SHOWTASKPANE_MENU_ID

            Dim mnuShowTaskPaneButton As Office.CommandBarButton = CType(mnuNewMenuPopup.Controls().Add(Office.MsoControlType.msoControlButton), Office.CommandBarButton)
            mnuShowTaskPaneButton.Caption = StringResourceTable.GetStringByResourceID("LABEL_EXCEL_ADDINSMENU_RDA_SHOWTASKPANE")
            ' OnAction names the public macro mnu_ShowTaskPane2, so renaming that method
            ' breaks this menu button.
            mnuShowTaskPaneButton.OnAction = "mnu_ShowTaskPane2"

        End If

    End Sub

    Private Shared Sub RemoveShowTaskPaneMenu()

        Dim outerControl As Office.CommandBarPopup = Nothing

        Dim foundExistingMenu As Boolean = False
        Dim RDATaskpaneMenuCaption As String = StringResourceTable.GetStringByResourceID("LABEL_EXCEL_ADDINSMENU_RDA_TITLE")

        For Each ctrl In _app.CommandBars(1).Controls()
            ' If the FinancialReporting Menu has already been created
            If ctrl.Caption = RDATaskpaneMenuCaption AndAlso (TypeOf (ctrl) Is Office.CommandBarPopup) AndAlso CType(ctrl, Office.CommandBarPopup).Tag IsNot Nothing AndAlso CType(ctrl, Office.CommandBarPopup).Tag = SHOWTASKPANE_MENU_ID Then
                outerControl = CType(ctrl, Office.CommandBarPopup)
                foundExistingMenu = True
                Exit For
            End If
        Next

        ' Before updating the Financial Reporting menu commandbars delete this outer empty command bar.
        If foundExistingMenu AndAlso outerControl IsNot Nothing Then
            ' Remove the inner CommandBarPopups
            Dim Controls As Office.CommandBarControls = outerControl.Controls
            ' Office collections are 1-based. Deleting from the end keeps the indexes of the
            ' remaining items valid.
            For index As Integer = Controls.Count To 1 Step -1
                Controls(index).Delete()
            Next

            ' Remove the outer CommandBarPopup by finding it.
            Controls = _app.CommandBars(1).Controls ' xlWorksheetMenuBar
            ' The outer popup is found again by caption and tag in the menu bar and deleted
            ' from there.
            For index As Integer = Controls.Count To 1 Step -1
                If Controls(index).Caption = RDATaskpaneMenuCaption And Controls(index).Tag = SHOWTASKPANE_MENU_ID Then
                    Controls(index).Delete()
                    Exit For
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' The delegate runs on the thread that owns the task pane panel. The caller blocks until
    ''' it returns.
    ''' </summary>
    Public Shared Function Invoke(ByVal toInvoke As System.Delegate) As Object
        Return CType(_ctpInvoker.ContentControl, Panel).Invoke(toInvoke)
    End Function
    Public Shared Function Invoke2(ByVal toInvoke As System.Delegate, ByVal arg As Object) As Object
        Return CType(_ctpInvoker.ContentControl, Panel).Invoke(toInvoke, arg)
    End Function

    Public Shared Sub mnu_ShowTaskPane2()
        Try
            If (Not CurrentWorkbookIsValidForSageExcelFunctions) Then
                MsgBox(StringResourceTable.GetStringByResourceID("ERROR_SHOWTASKPANE_DATANOTVALID"),
                       MsgBoxStyle.Information, StringResourceTable.GetStringByResourceID("ERROR_TITLE_SHOWTASKPANE_DATANOTVALID"))
            Else
                ' Visibility is only changed when the pane exists and is hidden.
                If (Not _ctp Is Nothing) And (Not _ctp.Visible) Then
                    ' Just do a simple global visibility change.
                    _ctp.Visible = True
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.OkOnly, StringResourceTable.GetStringByResourceID("ERROR_TITLE_SHOWTASKPANE_UNHANDLEDERROR"))
        End Try
    End Sub

    ' Public visibility needed for workbook specific menu button click
    Public Shared Sub StartManualDataLoad()
        ' Both the key and the workbook are taken before _currwb is cleared below.
        Dim cws = GetWorkbookMemStoreKey(CurrentWorkbook)
        Dim wb As Microsoft.Office.Interop.Excel.Workbook = CurrentWorkbook

        ' Free up all the memory being used in the memstores object for the current workbook.
        If (mdictMemStores.ContainsKey(cws)) Then
            mdictMemStores.Remove(cws)
        End If

        ' Reloads the current memstores object and automatically populates it with the data.
        _currwb = Nothing

        ' Re-running activation with the store removed rebuilds the memstore for this
        ' workbook.
        WorkbookActivated(wb, True)
    End Sub

    ''' <summary>
    ''' Tells us if we should fo a GC.Collect() in the event loop.
    ''' </summary>
    Friend Shared Property MemoryReclaimed As Boolean

    ''' <summary>
    ''' Fires when the selection of cells changes.
    ''' </summary>
    Private Sub SheetSelectionChanged(Sh As Object, Target As Microsoft.Office.Interop.Excel.Range)
    End Sub

    ''' <summary>
    ''' Tell us when a sheet has finised recalcualting
    ''' </summary>
    Private Sub SheetCalculated(sh As Microsoft.Office.Interop.Excel.Worksheet)
        ' Tell us if we should fo a GC.Collect() in the event loop.

        If Not mblnAwaitingReload AndAlso Not sh.Parent Is Nothing AndAlso TypeOf (sh.Parent) Is Microsoft.Office.Interop.Excel.Workbook Then
            ' The flag is cleared after collecting, so each reclaim triggers at most one
            ' GC.Collect.
            If MemoryReclaimed Then
                GC.Collect()
                MemoryReclaimed = False
            End If

            Dim wb As Microsoft.Office.Interop.Excel.Workbook = CType(sh.Parent, Microsoft.Office.Interop.Excel.Workbook)
            ' Sheets of a background workbook are recorded as calculated. Sheets of the active
            ' workbook are instead removed from that workbook's pending list.
            If wb IsNot _app.ActiveWorkbook Then
                ' Only treat the the workbook if it exists in the workbooks. i.e. the workbook is listed in the workbooks. CVE-13130 handling.
                For Each workbook As Microsoft.Office.Interop.Excel.Workbook In _app.Workbooks
                    ' The workbook is matched by name against the open Workbooks collection,
                    ' so sheets of a workbook not in that collection are never recorded.
                    If workbook.Name = wb.Name Then
                        ' That workbook has been calculated this second
                        Dim shstCalcedSheets As List(Of String) = Nothing
                        If Not mdictWorkbooksToRecalculate.ContainsKey(wb.Name) Then
                            shstCalcedSheets = New List(Of String)
                            mdictWorkbooksToRecalculate.Add(wb.Name, shstCalcedSheets)
                        End If
                        shstCalcedSheets = mdictWorkbooksToRecalculate.Item(wb.Name)
                        If Not shstCalcedSheets.Contains(sh.Name) Then
                            shstCalcedSheets.Add(sh.Name)
                        End If
                        ' Processing stops after the first workbook whose name matches.
                        Exit Sub
                    End If
                Next
            Else
                ' That sheet has been done
                Dim lstSheetNames As List(Of String) = Nothing
                ' When there is no entry for this workbook, there is nothing pending to clear.
                If mdictWorkbooksToRecalculate.TryGetValue(wb.Name, lstSheetNames) Then
                    If lstSheetNames.Contains(sh.Name) Then
                        lstSheetNames.Remove(sh.Name)
                    End If
                End If
            End If
        End If



    End Sub

    ''' <summary>
    ''' Run every time the Excel Window has been adjusted by the user. (Resize shortcut (CTRL+F8), maximise, minimise, re-size manually, scroll arrows)
    ''' </summary>
    Private Sub ExcelWindowResize(wb As Microsoft.Office.Interop.Excel.Workbook, wn As Microsoft.Office.Interop.Excel.Window)

        ' Check that the resize event should do something.
        If Not mblnAwaitingReload AndAlso Not _ctp Is Nothing AndAlso Not _ctp.ContentControl Is Nothing Then
            ' Update our resize event with the new one from Excel.
            pnl_SizeChanged(_ctp.ContentControl, Nothing)
        End If

    End Sub

    Private Shared Function GetTaskpaneForCurrentWorkbookForExcelSDIMode(workbook As Microsoft.Office.Interop.Excel.Workbook) As Tuple(Of CustomTaskPane, IntelligenceTaskPaneWinPhoneStyle)
        ' Outside SDI mode this always returns Nothing.
        If (mblnExcelUsingSDI) Then
            ' It is SDI, so return a new taskpane if need be for the current Workbook (even though in SDI mode each workbook has its own window)
            Dim key As String = GetTaskPaneStoreKey(workbook)
            Dim taskPaneForCurrentWorkBook As Tuple(Of CustomTaskPane, IntelligenceTaskPaneWinPhoneStyle) = Nothing
            ' With no window key there is no lookup, and Nothing is returned.
            If Not String.IsNullOrEmpty(key) Then
                mdictTaskPanesForExcelSDIMode.TryGetValue(key, taskPaneForCurrentWorkBook)
            End If
            Return taskPaneForCurrentWorkBook
        Else
            ' Not SDI, so return nothing.
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Helper function used to get the Key the current window is being stored at in the taskpane store when Excel is in SDI mode.
    ''' </summary>
    ''' <param name="workbook">The workbook</param>
    ''' <returns>The manageable workbook info store key, if valid or empty string if invalid</returns>
    Private Shared Function GetTaskPaneStoreKey(workbook As Microsoft.Office.Interop.Excel.Workbook) As String
        Dim excelWorkbookWindowKey As String = ""
        Dim workbookWindow As Object = GetWindowForWorkbookForExcelSDIMode(workbook)
        If workbookWindow IsNot Nothing Then
            ' The key is the workbook window's hwnd as text. It is empty when no window is
            ' found.
            excelWorkbookWindowKey &= workbookWindow.hwnd
        End If
        Return excelWorkbookWindowKey.ToUpper()
    End Function

End Class
