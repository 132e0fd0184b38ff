// Stands in for the enumerations of Codejock's CommandBars ActiveX interop (XtremeCommandBars.dll): the
// members BICore names.
namespace XtremeCommandBars
{
    public enum XTPControlType { xtpControlButton = 1, xtpControlPopup = 2 }

    public enum XTPImageState { xtpImageNormal = 0 }

    public enum XTPButtonStyle { xtpButtonAutomatic = 0, xtpButtonCaption = 1 }

    public enum XTPVisualTheme { xtpThemeRibbon = 1 }

    public enum XTPTabAppearanceStyle { xtpTabAppearancePropertyPageAccess2007 = 1 }

    public enum XTPToolBarFlags { xtpFlagStretched = 1 }
}
