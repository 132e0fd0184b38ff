' Gives the admin form's menu items their captions from lookup functions keyed by enum values, so
' the text comes from those lookups rather than from the designer. Web-content help items also
' receive a URL in their Tag and are hidden when that lookup yields nothing, while file, window
' and root menus only have their text replaced.
Partial Class frmIxsaNixAdmin
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    ''' <summary>
    ''' Each menu gets its text from the lookup that matches its group: web resources, file menu,
    ''' window menu or base menu. Only the seven web items have their Visible state changed; every
    ''' other item keeps the visibility it already had.
    ''' </summary>
    Public Sub InitialiseMenuAliases()

        ' The URL is stored in Tag next to the caption. Visible is true only when Tag compares
        ' greater than an empty string, so an item whose URL lookup returns a blank value is
        ' hidden.
        With mnuHelpWebSite
            .Text = GetWebResourceName(eWebContentItems.eHomePage)
            .Tag = GetWebURL(eWebContentItems.eHomePage)
            .Visible = (.Tag > "")
        End With
        With mnuAcademyWebSite
            .Text = GetWebResourceName(eWebContentItems.eLearning)
            .Tag = GetWebURL(eWebContentItems.eLearning)
            .Visible = (.Tag > "")
        End With
        With mnuHelpInfoBase
            .Text = GetWebResourceName(eWebContentItems.eKnowledgebase)
            .Tag = GetWebURL(eWebContentItems.eKnowledgebase)
            .Visible = (.Tag > "")
        End With
        With mnuHelpContactUs
            .Text = GetWebResourceName(eWebContentItems.eContactUs)
            .Tag = GetWebURL(eWebContentItems.eContactUs)
            .Visible = (.Tag > "")
        End With
        With mnuHelpFeedback
            .Text = GetWebResourceName(eWebContentItems.eFeedback)
            .Tag = GetWebURL(eWebContentItems.eFeedback)
            .Visible = (.Tag > "")
        End With
        With mnuHelpPoweredBy
            .Text = GetWebResourceName(eWebContentItems.ePoweredBy)
            .Tag = GetWebURL(eWebContentItems.ePoweredBy)
            .Visible = (.Tag > "")
        End With
        With mnuHelpDataDictionary
            .Text = GetWebResourceName(eWebContentItems.eDataDictionary)
            .Tag = GetWebURL(eWebContentItems.eDataDictionary)
            .Visible = (.Tag > "")
        End With

        ' These File menu items only have their caption replaced; Tag and Visible are not touched
        ' here.
        mnuBackup.Text = GetFileMenuName(eFileMenuItems.eBackup)
        mnuSwitchMetaData.Text = GetFileMenuName(eFileMenuItems.eChangeMetaData)
        mnuCompact.Text = GetFileMenuName(eFileMenuItems.eCompactMetaData)
        mnuCentraliseUpdates.Text = GetFileMenuName(eFileMenuItems.eChangeSoftUpdateFolder)
        mnuProxy.Text = GetFileMenuName(eFileMenuItems.eConfigureInternet)
        mnuExit.Text = GetFileMenuName(eFileMenuItems.eExit)

        '----Window Menu
        mnuWTileH.Text = GetWinMenuName(eWindowMenuItems.eTileHorizontal)
        mnuWTileV.Text = GetWinMenuName(eWindowMenuItems.eTileVertical)
        mnuWCascade.Text = GetWinMenuName(eWindowMenuItems.eCascade)

        '----Root Menus
        mnuOpenExplore.Text = GetBaseMenuName(eBaseMenuItems.eBaseOpen)
        mnuFile.Text = GetBaseMenuName(eBaseMenuItems.eBaseFile)
        mnuEdit.Text = GetBaseMenuName(eBaseMenuItems.eBaseEdit)
        mnuHelpRoot.Text = GetBaseMenuName(eBaseMenuItems.eBaseHelpRoot)
        mnuMainEdit.Text = GetBaseMenuName(eBaseMenuItems.eBaseMainEdit)
        mnuMainReport.Text = GetBaseMenuName(eBaseMenuItems.eBaseReport)
        mnuMainInstance.Text = GetBaseMenuName(eBaseMenuItems.eBaseInstance)
        ' mnuCustom takes the Tools caption even though its name differs from the enum entry.
        mnuCustom.Text = GetBaseMenuName(eBaseMenuItems.eBaseTools)
        mnuWindow.Text = GetBaseMenuName(eBaseMenuItems.eBaseWindow)
        ' mnuMainHelp and mnuHelpRoot are set from two separate enum entries, eBaseHelp and
        ' eBaseHelpRoot, so each caption can differ.
        mnuMainHelp.Text = GetBaseMenuName(eBaseMenuItems.eBaseHelp)

    End Sub

#End Region
End Class
