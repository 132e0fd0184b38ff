''' <summary>
''' Looks up localized text via a handler stored in the AppDomain data slot, returning the supplied
''' default when no handler is registered.
''' </summary>
Module modLangResource
  Public Const PARSER_INVALIDSHEETREF As String = "PARSER_INVALIDSHEETREF"
  Public Function GetResValue(Key As String, DefaultValue As String) As String
    Dim LngHandler As Object = AppDomain.CurrentDomain.GetData("GlobalResourceForOtherDesignerDLLs")

    If LngHandler IsNot Nothing Then
      Return LngHandler.GetResValue(Key, DefaultValue)
    Else
      Return DefaultValue
    End If
  End Function
End Module
