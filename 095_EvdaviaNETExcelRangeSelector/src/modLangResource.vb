Module modLangResource
    Public Const MSGBOX_SELECTWARNING_MSG = "MSGBOX_SELECTWARNING_MSG"
    Public Const MSGBOX_SELECTWARNING_TITLE = "MSGBOX_SELECTWARNING_TITLE"
    Public Const MSGBOX_BOOKNOTSET_MSG = "MSGBOX_BOOKNOTSET_MSG"
    ''' <summary>
    ''' GetResValue method under your forms will call this. Crutch to handle ReAtom or similar projects.
    ''' This technique ensures your LDM and your project can call other projects but with their LDMs.
    ''' </summary>
    ''' <param name="Key">Resource Key.</param>
    ''' <param name="DefaultValue">Default Value.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetResValue(ByVal Key As String, ByVal DefaultValue As String) As String
        Dim resourceProvider
        resourceProvider = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")
        If resourceProvider IsNot Nothing Then
            ' Late-bound call: the stored object needs a GetResValue(String, String) member, or
            ' this throws at run time.
            Return resourceProvider.GetResValue(Key, DefaultValue)
        Else
            ' With no provider registered, the caller's default text is used unchanged.
            Return DefaultValue
        End If
    End Function
End Module
