' Sets up the command-bar artwork and theme actions for frmIxsaNixAdmin using the
' XtremeCommandBars library. The two icon loaders first turn off the shared image list. They then
' pull each bitmap from GetCommandResourceImage and add it to ImageManager.Icons under a command
' id. The connector loader reuses several report-manager pictures under ids of its own.
' CreateActions switches on the action system and adds the theme entries. SetResourceImages loads
' an outside image resource set and then re-measures and repaints the bars and any tab workspace.
' Two path helpers build file names inside the Images folder beside the running program.
Partial Friend Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Registers the icon set for the report manager commands, one AddBitmap call per id. The
    ''' shared image list is switched off before any bitmap is added, so the order of these
    ''' statements should stay as it is.
    ''' </summary>
    Private Sub LoadReportManagerIcons()
        'UPGRADE_WARNING: CommandBars property CommandBars.Options.UseSharedImageList has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        CommandBars.Options.UseSharedImageList = False
        ' GetHbitmap turns the resource image into a GDI bitmap handle, which is narrowed with
        ' CInt to the Integer that AddBitmap takes. The one-element array holds the command id the
        ' icon is filed under, and the image is added in the normal state. The trailing True is
        ' passed straight through to AddBitmap.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4011).GetHbitmap()), New Object() {CShort(4011)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' 57665 is above the Short maximum of 32767, so CShort would raise an overflow here. It is
        ' the one id in this method boxed as an Integer instead.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(57665).GetHbitmap()), New Object() {57665}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3019).GetHbitmap()), New Object() {CShort(3019)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3020).GetHbitmap()), New Object() {CShort(3020)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3021).GetHbitmap()), New Object() {CShort(3021)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3022).GetHbitmap()), New Object() {CShort(3022)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3023).GetHbitmap()), New Object() {CShort(3023)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3024).GetHbitmap()), New Object() {CShort(3024)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3025).GetHbitmap()), New Object() {CShort(3025)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3026).GetHbitmap()), New Object() {CShort(3026)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3027).GetHbitmap()), New Object() {CShort(3027)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3028).GetHbitmap()), New Object() {CShort(3028)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3029).GetHbitmap()), New Object() {CShort(3029)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3030).GetHbitmap()), New Object() {CShort(3030)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3031).GetHbitmap()), New Object() {CShort(3031)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3032).GetHbitmap()), New Object() {CShort(3032)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3033).GetHbitmap()), New Object() {CShort(3033)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3034).GetHbitmap()), New Object() {CShort(3034)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' The ids from 3006 to 3018 follow the 3019–3034 run, and 3010 is added just before 3009.
        ' Each call stands alone, so another icon can be added by copying one line and changing
        ' the id in both places.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3006).GetHbitmap()), New Object() {CShort(3006)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3007).GetHbitmap()), New Object() {CShort(3007)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3008).GetHbitmap()), New Object() {CShort(3008)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3010).GetHbitmap()), New Object() {CShort(3010)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3009).GetHbitmap()), New Object() {CShort(3009)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3011).GetHbitmap()), New Object() {CShort(3011)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3012).GetHbitmap()), New Object() {CShort(3012)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3013).GetHbitmap()), New Object() {CShort(3013)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3014).GetHbitmap()), New Object() {CShort(3014)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3015).GetHbitmap()), New Object() {CShort(3015)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3016).GetHbitmap()), New Object() {CShort(3016)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3017).GetHbitmap()), New Object() {CShort(3017)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3018).GetHbitmap()), New Object() {CShort(3018)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' Ids 3035 to 3039 close the list. LoadConnectorIcons registers these same ids, together
        ' with 4011, 57665 and 3019 to 3021.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3035).GetHbitmap()), New Object() {CShort(3035)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3036).GetHbitmap()), New Object() {CShort(3036)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3037).GetHbitmap()), New Object() {CShort(3037)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3038).GetHbitmap()), New Object() {CShort(3038)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3039).GetHbitmap()), New Object() {CShort(3039)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
    End Sub

    ''' <summary>
    ''' Registers the connector command icons, following the same steps as LoadReportManagerIcons.
    ''' Here the resource id and the key id do not always match: some connector commands show
    ''' pictures taken from report-manager resources.
    ''' </summary>
    Private Sub LoadConnectorIcons()
        'UPGRADE_WARNING: CommandBars property CommandBars.Options.UseSharedImageList has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        CommandBars.Options.UseSharedImageList = False
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4011).GetHbitmap()), New Object() {CShort(4011)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(57665).GetHbitmap()), New Object() {57665}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3019).GetHbitmap()), New Object() {CShort(3019)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3020).GetHbitmap()), New Object() {CShort(3020)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3021).GetHbitmap()), New Object() {CShort(3021)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' Ids 4015 and 4016 are loaded from resources of their own and appear only in this method.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4015).GetHbitmap()), New Object() {CShort(4015)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4016).GetHbitmap()), New Object() {CShort(4016)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' Starting here, a call can load one resource but file it under another id. Image 3024
        ' becomes icon 4017, 3025 becomes 4018 and 3026 becomes 4019. Changing the first number
        ' changes the picture, while changing the array value changes which command gets it.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3024).GetHbitmap()), New Object() {CShort(4017)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3025).GetHbitmap()), New Object() {CShort(4018)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3026).GetHbitmap()), New Object() {CShort(4019)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' Ids 4020 to 4027 each load the resource of the same number.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4020).GetHbitmap()), New Object() {CShort(4020)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4021).GetHbitmap()), New Object() {CShort(4021)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4022).GetHbitmap()), New Object() {CShort(4022)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4023).GetHbitmap()), New Object() {CShort(4023)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4024).GetHbitmap()), New Object() {CShort(4024)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4025).GetHbitmap()), New Object() {CShort(4025)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4026).GetHbitmap()), New Object() {CShort(4026)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4027).GetHbitmap()), New Object() {CShort(4027)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' The picture from resource 3006 is filed under id 4033, so no resource numbered 4033 is
        ' read here.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3006).GetHbitmap()), New Object() {CShort(4033)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4034).GetHbitmap()), New Object() {CShort(4034)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4035).GetHbitmap()), New Object() {CShort(4035)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' Resources 3016 and 3017 are reused as icons 4036 and 4037. The 4034, 4035, 4038 and 4039
        ' calls around them load their own resources.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3016).GetHbitmap()), New Object() {CShort(4036)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3017).GetHbitmap()), New Object() {CShort(4037)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4038).GetHbitmap()), New Object() {CShort(4038)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(4039).GetHbitmap()), New Object() {CShort(4039)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ' The list ends with ids 3035 to 3039 under their own numbers, the same as in the
        ' report-manager set.
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3035).GetHbitmap()), New Object() {CShort(3035)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3036).GetHbitmap()), New Object() {CShort(3036)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3037).GetHbitmap()), New Object() {CShort(3037)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3038).GetHbitmap()), New Object() {CShort(3038)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
        ImageManager.Icons.AddBitmap(CInt(GetCommandResourceImage(3039).GetHbitmap()), New Object() {CShort(3039)}, XtremeCommandBars.XTPImageState.xtpImageNormal, True)
    End Sub

    ''' <summary>
    ''' Returns the path of a placeholder icon in the Images folder under the program directory. For
    ''' example, small = True gives "&lt;dir&gt;\Images\PlaceHolder.ico" and False gives
    ''' "&lt;dir&gt;\Images\PlaceHolderLarge.ico". The path is only built; the file is not checked
    ''' for existence.
    ''' </summary>
    Private Function GetIconPath(ByVal small As Boolean) As String
        If small Then
            GetIconPath = My.Application.Info.DirectoryPath & "\Images\" & "PlaceHolder.ico"
        Else
            GetIconPath = My.Application.Info.DirectoryPath & "\Images\" & "PlaceHolderLarge.ico"
        End If
    End Function

    ''' <summary>
    ''' Joins the program directory, "\Images\" and the given name. For example, "Save.ico" becomes
    ''' "&lt;dir&gt;\Images\Save.ico". The name is used as given, without checking for a folder
    ''' part, an extension or whether the file exists.
    ''' </summary>
    Private Function GetAppIconPath(ByVal FileName As String) As String
        GetAppIconPath = My.Application.Info.DirectoryPath & "\Images\" & FileName
    End Function

    Private Sub CreateActions()
        ' Actions must be enabled on the command bars before CommandBars.Actions.Add is called, so
        ' this line has to come first.
        CommandBars.EnableActions()

        'Theme Actions
        CommandBars.Actions.Add(2890, "Office 2007 Blue", "Office 2007 Blue", "Office 2007 Blue", "Themes")
        ' The theme ids run from 2890 to 2899, skipping 2895. The same text fills the caption,
        ' tooltip and description arguments, and every action goes into the Themes category.
        ' Anything that handles these actions has to use the same ids.
        CommandBars.Actions.Add(2891, "Office 2007 Silver", "Office 2007 Silver", "Office 2007 Silver", "Themes")
        CommandBars.Actions.Add(2892, "Office 2007 Black", "Office 2007 Black", "Office 2007 Black", "Themes")
        CommandBars.Actions.Add(2893, "Office 2007 Aqua", "Office 2007 Aqua", "Office 2007 Aqua", "Themes")
        CommandBars.Actions.Add(2894, "Windows 7 Scenic", "Windows 7 Scenic", "Windows 7 Scenic", "Themes")
        CommandBars.Actions.Add(2896, "Office 2010 Blue", "Office 2010 Blue", "Office 2010 Blue", "Themes")
        CommandBars.Actions.Add(2897, "Office 2010 Silver", "Office 2010 Silver", "Office 2010 Silver", "Themes")
        CommandBars.Actions.Add(2898, "Office 2010 Black", "Office 2010 Black", "Office 2010 Black", "Themes")
        CommandBars.Actions.Add(2899, "System", "System", "System", "Themes")
    End Sub

    ''' <summary>
    ''' Loads a set of resource images from the given DLL and INI file into the library's global
    ''' settings, then updates this form's command bars to show them. Both arguments are passed
    ''' ByRef but only read, never changed.
    ''' </summary>
    Public Sub SetResourceImages(ByRef DllFileName As String, ByRef INIFileName As String)
        UpgradeSupport.XtremeCommandBarsCommandBarsGlobalSettings_definst.ResourceImages.LoadFromFile(DllFileName, INIFileName)
        ' RefreshMetrics is called first so the paint manager picks up sizes from the new images.
        ' RecalcLayout then lays the bars out again using those sizes.
        CommandBars.PaintManager.RefreshMetrics()
        CommandBars.RecalcLayout()

        ' In VB, "Is" and "=" share one precedence level and are evaluated left to right. This
        ' reads as (TabWorkspace Is Nothing) = False, so the block runs only when a tab workspace
        ' exists.
        If CommandBars.TabWorkspace Is Nothing = False Then
            'UPGRADE_WARNING: Member PaintManager.Appearance has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            CommandBars.TabWorkspace.PaintManager.Appearance = XtremeCommandBars.XTPTabAppearanceStyle.xtpTabAppearancePropertyPageAccess2007
            ' The refresh repaints the tabs in the appearance style set on the line above.
            CommandBars.TabWorkspace.Refresh()
        End If

    End Sub

End Class
