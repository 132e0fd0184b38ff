Imports System.IO

''' <summary>
''' The add-in's shared helpers: error and information messages, the running Excel, the help file,
''' form icons and name checks.
''' </summary>
Public Module modCommon

    Public Delegate Sub ParameterlessDelegate()
    Public Delegate Sub StringParameterDelegate(ByVal Value As String)
    Public Delegate Function ParameterlessReturnsStringListDelegate() As List(Of String)

    ''' <summary>
    ''' Characters that may not stand in a layout, row set or file name.
    ''' </summary>
    Private ReadOnly IllegalChars As Char() = Path.GetInvalidFileNameChars()

    Public Sub AppErrorHandler(ByVal Message As String, Optional ByVal Source As String = "")
        MsgBox(Message, MsgBoxStyle.Critical, If(String.IsNullOrEmpty(Source), GetResValue("ERROR_OCCURRED", "Error Occurred"), Source))
    End Sub

    Public Sub AppErrorHandler2(ByVal ex As Exception, ByVal Title As String)
        MsgBox(ex.Message, MsgBoxStyle.Critical, Title)
    End Sub

    Public Sub AppInfoMessage(ByVal Message As String, ByVal Title As String)
        MsgBox(Message, MsgBoxStyle.Information, Title)
    End Sub

    ''' <summary>
    ''' The Excel the add-in runs in; the workbook name is not needed to find it.
    ''' </summary>
    Public Function GetExcelApplication(ByVal WorkbookName As String) As Microsoft.Office.Interop.Excel.Application
        Return Globals.ThisAddIn.Application
    End Function

    ''' <summary>
    ''' Opens the help file the add-in found at start-up, or says that there is none.
    ''' </summary>
    Public Sub ShowHelpFile()
        Try
            Dim strFilePath As String = Globals.ThisAddIn.HelpFilePath
            If Not String.IsNullOrEmpty(strFilePath) AndAlso File.Exists(strFilePath) Then
                Process.Start(strFilePath)
            Else
                MsgBox(GetResValue("NO_HELP_FILE_FOUND_MODCOMMON_SHOWHELPFILE", "No Help File Found"), MsgBoxStyle.Critical, GetResValue("HELP_FILE_ERROR_MODCOMMON_SHOWHELPFILE", "Help File Error"))
            End If
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical, GetResValue("HELP_CLICK_ERROR_MODCOMMON_SHOWHELPFILE", "Help Click Error"))
        End Try
    End Sub

    Private Declare Function DestroyIcon Lib "user32.dll" (ByVal hIcon As IntPtr) As Boolean

    Public Sub AssignBitmapToFormIcon(ByVal bmp As Drawing.Bitmap, ByRef theForm As Form)
        Dim hIcon As IntPtr = bmp.GetHicon
        Using bmpIcon As Icon = Icon.FromHandle(hIcon)
            theForm.Icon = CType(bmpIcon.Clone(), Icon)
        End Using
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then DestroyIcon(hIcon)
    End Sub

    ''' <summary>
    ''' The text after the last separator; a name without one comes back whole, Nothing gives "".
    ''' </summary>
    Public Function GetFileNameFromPath(ByVal FilePath As String) As String
        If String.IsNullOrEmpty(FilePath) Then Return ""
        Return FilePath.Substring(FilePath.LastIndexOf(IO.Path.DirectorySeparatorChar) + 1)
    End Function

    ''' <summary>
    ''' Ends the path with one backslash, so a file name can follow.
    ''' </summary>
    Public Function WrapPath(ByVal FolderPath As String) As String
        If String.IsNullOrEmpty(FolderPath) OrElse FolderPath.EndsWith("\") Then Return FolderPath
        Return FolderPath & "\"
    End Function

    ''' <summary>
    ''' Drops the characters a name may not hold; with AllowSpaces False the spaces go as well.
    ''' </summary>
    Public Function StripIllegalChars(ByVal Value As String, ByVal AllowSpaces As Boolean) As String
        Dim result As New Text.StringBuilder
        For Each c As Char In If(Value, "")
            If Array.IndexOf(IllegalChars, c) < 0 AndAlso (AllowSpaces OrElse c <> " "c) Then result.Append(c)
        Next
        Return result.ToString
    End Function

    Public Function ContainsIllegalChars(ByVal Value As String, ByVal AllowSpaces As Boolean) As Boolean
        Return StripIllegalChars(Value, AllowSpaces) <> If(Value, "")
    End Function

    Public Function ContainsIllegalFileNameChars(ByVal Value As String) As Boolean
        Return If(Value, "").IndexOfAny(IllegalChars) >= 0
    End Function

    Public Function GetSegoeFont() As Drawing.Font
        Return New Drawing.Font("Segoe UI", 9.0!)
    End Function

    ''' <summary>
    ''' Set by the ribbon: the ribbon loaded, the distribution group loaded, the ERP (X3) ribbon
    ''' answered.
    ''' </summary>
    Public gBlnLoaded As Boolean
    Public gBlnDistLoaded As Boolean
    Public gX3RibbonLoaded As Boolean

    ''' <summary>
    ''' Name of the RDA add-in whose layouts the designer edits in RDA mode.
    ''' </summary>
    Private Const RDA_ADDIN_NAME As String = "ValmeVex.ExcelFunctions2.xll"

    ''' <summary>
    ''' Largest all-accounts detail (in bytes) the pipe to the RDA add-in is asked to carry.
    ''' </summary>
    Private Const MAX_ACCOUNT_DETAIL_BYTES As Integer = 10 * 1024 * 1024

    Private gBlnRDAMode As Boolean
    Private gObjThemeDictionary As Object
    Private gStrThemeDictionaryPath As String

    Public Function IsRDAMode() As Boolean
        Return gBlnRDAMode
    End Function

    ''' <summary>
    ''' RDA mode is on while Excel has the RDA add-in installed.
    ''' </summary>
    Public Sub SetRDAMode()
        gBlnRDAMode = False
        For addInIndex As Integer = 1 To Globals.ThisAddIn.Application.AddIns.Count
            If Globals.ThisAddIn.Application.AddIns(addInIndex).Name = RDA_ADDIN_NAME AndAlso Globals.ThisAddIn.Application.AddIns(addInIndex).Installed Then gBlnRDAMode = True
        Next
    End Sub

    ''' <summary>
    ''' The RDA add-in's configuration, asked for over its pipe.
    ''' </summary>
    Public Function GetRDAConfiguration() As Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration.RDAConfiguration
        Dim objClient As New Global.ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient
        Dim strConfig As String = objClient.GetRDAConfigText()
        If objClient.Error IsNot Nothing Then
            If TypeOf objClient.Error Is TimeoutException Then Throw GetRDABridgeTimeOutError()
            Throw objClient.Error
        End If
        Return Global.ValmeVex.ExcelFunctions.ValmeVex.ExcelFunctions.Configuration.RDAConfiguration.LoadFromString(strConfig)
    End Function

    Public Function GetRDABridgeTimeOutError() As Exception
        Return New TimeoutException(GetResValue("EVDAVIAWIZARD_RDABRIDGE_TIMEOUT", "The report add-in did not answer in time. Please make sure it is loaded and not busy, then try again."))
    End Function

    ''' <summary>
    ''' True when the detail of all accounts is more than the pipe is asked to carry.
    ''' </summary>
    Public Function DoesTotalAccountDetailViaNamedPipeExceedMaxSize() As Boolean
        Return New Global.ValmeVex.ExcelFunctions.RDAtoRDBridge.RDAIPCClient().GetMaxSizeInBytesForAllAccountsLink() > MAX_ACCOUNT_DETAIL_BYTES
    End Function

    Public Function IsEvo() As Boolean
        Return IsEvoMode
    End Function

    Public Function IsPartner() As Boolean
        Return IsPartnerMode
    End Function

    ''' <summary>
    ''' The Evo and partner look: the control's data and header colours of those modes.
    ''' </summary>
    Public Sub MakeEvo(ByVal Element As System.Windows.Controls.Control)
        Element.Background = New System.Windows.Media.SolidColorBrush(System.Windows.Media.Colors.Chocolate)
        Element.Foreground = System.Windows.Media.Brushes.White
    End Sub

    Public Function IsInDesignMode() As Boolean
        Return System.ComponentModel.DesignerProperties.GetIsInDesignMode(New System.Windows.DependencyObject)
    End Function

    ''' <summary>
    ''' Reads a number written with a point as decimal symbol, whatever the user's locale:
    ''' "12.5" is 12.5; Nothing or empty is 0.
    ''' </summary>
    Public Function GetDoubleFromStringWithPointAsDecimalSymbol(ByVal Value As Object) As Double
        If Value Is Nothing OrElse CStr(Value) = "" Then Return 0
        Return Double.Parse(CStr(Value), Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' The heading of the designer's windows under a loaded theme.
    ''' </summary>
    Public Function GetThemedHeadingText() As String
        Return GetResValue("SKIN_HEADING_TEXT", GetResValue("SKIN_RIBBON_GROUP_HEADING_TEXT", "BI Reports"))
    End Function

    ''' <summary>
    ''' The loaded theme (the ResourceDictionary in ThemePath), read once per theme file.
    ''' </summary>
    Private Function GetThemeDictionary() As System.Windows.ResourceDictionary
        If gObjThemeDictionary Is Nothing OrElse gStrThemeDictionaryPath <> Globals.ThisAddIn.ThemePath Then
            Using fsTheme As New FileStream(Globals.ThisAddIn.ThemePath, FileMode.Open, FileAccess.Read)
                gObjThemeDictionary = CType(System.Windows.Markup.XamlReader.Load(fsTheme), System.Windows.ResourceDictionary)
            End Using
            gStrThemeDictionaryPath = Globals.ThisAddIn.ThemePath
        End If
        Return gObjThemeDictionary
    End Function

    ''' <summary>
    ''' Takes out of the dictionary the control's own (default) values of the keys the theme
    ''' defines, and merges the theme in their place.
    ''' </summary>
    Public Sub RemoveDefaultThemeFromDictionary(ByVal Resources As System.Windows.ResourceDictionary)
        Dim rdTheme As System.Windows.ResourceDictionary = GetThemeDictionary()
        For Each objKey As Object In rdTheme.Keys
            If Resources.Contains(objKey) Then Resources.Remove(objKey)
        Next
        If Not Resources.MergedDictionaries.Contains(rdTheme) Then Resources.MergedDictionaries.Add(rdTheme)
    End Sub

    Public Sub LoadTheme(ByVal Element As System.Windows.FrameworkElement)
        RemoveDefaultThemeFromDictionary(Element.Resources)
    End Sub

    ''' <summary>
    ''' A grouping button's second content ends in its period, 01 to 12 (e.g. "ACT03").
    ''' </summary>
    Public Function IsGroupItem12(ByVal ContentTwo As String) As Boolean
        Return GetPeriodOfGroupItem(ContentTwo) > 0
    End Function

    Private Function GetPeriodOfGroupItem(ByVal ContentTwo As String) As Integer
        Dim intPeriod As Integer
        If ContentTwo Is Nothing OrElse ContentTwo.Length < 2 OrElse Not Integer.TryParse(Right(ContentTwo, 2), intPeriod) Then Return 0
        Return If(intPeriod >= 1 AndAlso intPeriod <= 12, intPeriod, 0)
    End Function

    ''' <summary>
    ''' True when the button (Content, ContentTwo) is one of the twelve periods of the group whose
    ''' text is GroupText; GroupItem then holds its period number. "Actual Jan"/"ACT01" is period
    ''' 1 of "Actual".
    ''' </summary>
    Public Function IsGroupItem(ByVal GroupText As String, ByVal Content As String, ByVal ContentTwo As String, ByRef GroupItem As String) As Boolean
        Dim intPeriod As Integer = GetPeriodOfGroupItem(ContentTwo)
        If intPeriod = 0 OrElse RemoveNumericAndMonthText(Content) <> RemoveNumericAndMonthText(GroupText) Then Return False
        GroupItem = CStr(intPeriod)
        Return True
    End Function

    ''' <summary>
    ''' True when the period (1 to 12) lies in the quarter (1 to 4).
    ''' </summary>
    Public Function IsQuarter(ByVal Quarter As Integer, ByVal Period As Integer) As Boolean
        Return (Period - 1) \ 3 + 1 = Quarter
    End Function

    ''' <summary>
    ''' The text without its digits and month names (full or short, in the user's language):
    ''' "Actual Jan 2024" becomes "Actual".
    ''' </summary>
    Public Function RemoveNumericAndMonthText(ByVal Text As String) As String
        Dim fmt As Globalization.DateTimeFormatInfo = Globalization.CultureInfo.CurrentCulture.DateTimeFormat
        Dim strResult As String = Text.Where(Function(c) Not Char.IsDigit(c)).ToArray()
        Dim arrMonths As IEnumerable(Of String) = fmt.MonthNames.Concat(fmt.AbbreviatedMonthNames).Where(Function(m) m <> "").OrderByDescending(Function(m) m.Length)
        For Each strMonth As String In arrMonths
            strResult = System.Text.RegularExpressions.Regex.Replace(strResult, "\b" & System.Text.RegularExpressions.Regex.Escape(strMonth) & "\b", "", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        Next
        Return strResult.Trim()
    End Function
    ''' <summary>
    ''' The scroll viewer inside a list's template (its first child, a Border).
    ''' </summary>
    Public Function GetScrollViewer(ByVal Element As System.Windows.DependencyObject) As System.Windows.Controls.ScrollViewer
        Return CType(CType(System.Windows.Media.VisualTreeHelper.GetChild(Element, 0), System.Windows.Controls.Border).Child, System.Windows.Controls.ScrollViewer)
    End Function

    ''' <summary>
    ''' True when no tree editor is open; otherwise the open one is brought to the front.
    ''' </summary>
    Public Function AssertNoOtherReportingTreeWindowsOpen() As Boolean
        Return AssertNoOtherWindowOpen(Globals.ThisAddIn.EditTreeOpen, Globals.ThisAddIn.EditTreeHwnd)
    End Function

    Public Function AssertNoOtherDistributionWindowsOpen() As Boolean
        Return AssertNoOtherWindowOpen(Globals.ThisAddIn.EditInstructionsOpen, Globals.ThisAddIn.EditInstructionsHwnd)
    End Function

    Public Function AssertNoOtherDistSettingsWindowsOpen() As Boolean
        Return AssertNoOtherWindowOpen(Globals.ThisAddIn.DistSettingsOpen, Globals.ThisAddIn.DistSettingsHwnd)
    End Function

    Private Function AssertNoOtherWindowOpen(ByVal IsOpen As Boolean, ByVal Hwnd As IntPtr) As Boolean
        If Not IsOpen Then Return True
        Dim frmOpen As Control = Control.FromHandle(Hwnd)
        If frmOpen IsNot Nothing Then CType(frmOpen, Form).Activate()
        Return False
    End Function


End Module

''' <summary>
''' The English (United States) culture the wizard's dialogs format their numbers in.
''' </summary>
Public Class Helper
    Public Shared Function GetEnglishCultureInfo() As Globalization.CultureInfo
        Return ThisAddIn._US_Culture
    End Function
End Class
