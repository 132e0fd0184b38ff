''' <summary>
''' Defines eighteen public Short constants with distinct consecutive values from 20 through 37,
''' visible project-wide because they live in a module. Since no two share a value, a Short compared
''' against them identifies exactly one, and a new constant stays distinguishable only with an
''' unused value.
''' </summary>
Module modPLLIBExtended


    Public Const e_Ext_Hyperlink As Short = 20
    Public Const e_Ext_RichText As Short = 21
    Public Const e_Ext_RichTextReadOnly As Short = 22
    Public Const e_Not_SupportedByMetabase As Short = 23
    Public Const e_Ext_CommandButton As Short = 24
    Public Const e_Ext_PathBrowseTo As Short = 25
    Public Const e_Ext_FileBrowseToOrEdit As Short = 26
    Public Const e_Ext_SQLEdit As Short = 27
    Public Const e_Ext_SQLEditSmall As Short = 28
    Public Const e_Ext_SQLEditSmallReadOnly As Short = 29
    Public Const e_Ext_FuncWizard As Short = 30
    Public Const e_Ext_Digits As Short = 31
    Public Const e_Ext_ScriptEdit As Short = 32
    Public Const e_Ext_ManualLockedMulti As Short = 33
    Public Const e_Ext_Date As Short = 34
    Public Const e_Ext_SelectDSN As Short = 35
    Public Const e_Ext_ListViewAdd As Short = 36
    Public Const e_Ext_ComboLocked As Short = 37

End Module
