' Supplies localized caption strings and exports the application's resource tables as
' comma-separated text. Each MsgHead function passes a fixed key and an English default to
' TryGetResourceLabel. That function asks GLOB.AXLentAdmin for the label and falls back to the
' default when the lookup fails or comes back empty. DumpAllSystemResources walks five collections
' (the resource manager's collection, then messages, labels, yes/no prompts and errors) and writes
' each one as CSV text to a .dat file and a .csv file. When a language code is given, each
' collection also goes through BuildCSVresourceString twice more: once to get translated text, and
' once to rebuild the CSV with that text in place of the original values.
Option Explicit On
Imports System.Reflection
Imports System.Resources
Imports EVDAVIA_PRESENTATION
Imports EVDAVIA_OBJECTS
Module modCommonResources
    ''' <summary>
    ''' Source language code passed to the translator when dumping translated resources.
    ''' </summary>
    Public Const EVDAVIA_SYSTEM_CULTURE As String = "en"
    Public Const BI_RESOURCES_FOLDER As String = "BIRES"


    ''' <summary>
    ''' Each MsgHead function follows this pattern, and the second argument is the English text
    ''' returned when no label is found for the key.
    ''' </summary>
    Public Function MsgHeadThereIsAProblem() As String
        Dim strKey As String = "THERE_IS_A_PROBLEM"
        Return TryGetResourceLabel(strKey, "There is a problem")
    End Function
    Public Function MsgHeadError() As String
        Dim strKey As String = "ERROR_HEAD"
        Return TryGetResourceLabel(strKey, "Error")
    End Function
    Public Function MsgHeadErrorsOccurred() As String
        Dim strKey As String = "ERROR_OCCURRED_HEAD"
        Return TryGetResourceLabel(strKey, "Error Occurred")
    End Function
    Public Function MsgHeadAccessDenied() As String
        Dim strKey As String = "ACCESS_DENIED"
        Return TryGetResourceLabel(strKey, "Access Denied")
    End Function
    Public Function MsgHeadUnhandledError() As String
        Dim strKey As String = "UNHANDLED_ERROR"
        Return TryGetResourceLabel(strKey, "Unhandled Error")
    End Function
    Public Function MsgHeadStatus() As String
        Dim strKey As String = "HEAD_STATUS"
        Return TryGetResourceLabel(strKey, "Status")
    End Function
    Public Function MsgHeadUnknown() As String
        Dim strKey As String = "UNKNOWN_HEAD"
        Return TryGetResourceLabel(strKey, "Unknown")
    End Function
    Public Function MsgHeadInvalidInput() As String
        Dim strKey As String = "INVALID_INPUT"
        Return TryGetResourceLabel(strKey, "Invalid Input")
    End Function
    Public Function MsgHeadMessage() As String
        Dim strKey As String = "HEAD_MESSAGE"
        Return TryGetResourceLabel(strKey, "Message")
    End Function
    Public Function MsgHeadComplete() As String
        Dim strKey As String = "HEAD_COMPLETE"
        Return TryGetResourceLabel(strKey, "Complete")
    End Function
    Public Function MsgHeadCompleted() As String
        Dim strKey As String = "HEAD_COMPLETED"
        Return TryGetResourceLabel(strKey, "Completed")
    End Function
    Public Function MsgHeadFailed() As String
        Dim strKey As String = "HEAD_FAILED"
        Return TryGetResourceLabel(strKey, "Failed")
    End Function
    Public Function MsgHeadCompleteSuccess() As String
        Dim strKey As String = "HEAD_COMPLETE_SUCCESS"
        Return TryGetResourceLabel(strKey, "Completed Successfully")
    End Function
    Public Function MsgHeadCheckFailed() As String
        Dim strKey As String = "HEAD_CHECK_FAILED"
        Return TryGetResourceLabel(strKey, "Check Failed")
    End Function
    Public Function MsgHeadCancelled() As String
        Dim strKey As String = "HEAD_CANCELLED"
        Return TryGetResourceLabel(strKey, "Cancelled")
    End Function
    Public Function MsgHeadYES() As String
        Dim strKey As String = "HEAD_YES"
        Return TryGetResourceLabel(strKey, "YES")
    End Function
    Public Function MsgHeadNO() As String
        Dim strKey As String = "HEAD_NO"
        Return TryGetResourceLabel(strKey, "NO")
    End Function
    Private Function TryGetResourceLabel(ByRef Key As String, ByVal SysDefault As String) As String
        ' A failing lookup leaves the return value unset, and an unset String compares equal to ""
        ' in VB, so the default is used. For example, a missing THERE_IS_A_PROBLEM label yields
        ' "There is a problem".
        On Error Resume Next
        TryGetResourceLabel = GLOB.AXLentAdmin.GetLabel(Key, Nothing)
        If TryGetResourceLabel = "" Then
            TryGetResourceLabel = SysDefault
        End If
    End Function
    Private Function TryGetResourceMessage(ByRef Key As String, ByVal SysDefault As String) As String
        On Error Resume Next
        ' Same fallback rule as TryGetResourceLabel, but reads the Value of the Messages entry
        ' indexed by Key. A key not in the collection raises an error that is skipped, leaving the
        ' default.
        TryGetResourceMessage = GLOB.AXLentAdmin.Messages(Key).Value
        If TryGetResourceMessage = "" Then
            TryGetResourceMessage = SysDefault
        End If
    End Function
    ''' <summary>
    ''' An empty TranslateToLang dumps values as stored. Any other value is passed to the translator
    ''' as the target language code and also names a subfolder of the dump folder.
    ''' </summary>
    Public Sub DumpAllSystemResources(Optional ByVal TranslateToLang As String = "")
        Dim oErr As CErrorII
        Dim oResources As CStringResfactory
        Dim strResourceSegment As String
        Dim arrColumns(6) As Object
        Dim arrTranslatedColumns(2) As Object
        Dim strTranslated As String
        Dim strError As String
        Dim strResources As String
        Dim oMsg As CMessage
        Dim oLbl As CLabel
        Dim oYesNoQuest As CYesNoQuest
        Dim strLang As String
        Dim HellHasNoFury As Boolean

        strLang = TranslateToLang
        ' Set False here, so the notepad-launching blocks after each save do not run.
        HellHasNoFury = False
        ' Builds <application folder>\ResourceDump or ResourceDump\<lang>. strError holds this
        ' folder path rather than an error text, and after WrapPath the file names are appended
        ' straight onto it.
        strError = WrapPath(My.Application.Info.DirectoryPath) & "ResourceDump"
        If strLang > "" Then
            strError = strError & "\" & strLang
        End If
        CreateFolderRecursive(strError, True)
        strError = WrapPath(strError)


        Dim strTemp As String
        Dim objRes As Object
        oResources = GResourceManager
        ' Loads the resource collection on demand. If it is still Nothing afterwards, only this
        ' first section is skipped and the other four collections are still dumped.
        If oResources.ResourceCollection Is Nothing Then
            oResources.ForceResourceLoad()
        End If
        If Not oResources.ResourceCollection Is Nothing Then
            strTemp = ""
            strTemp = BuildCSVresourceString(oResources.ResourceCollection, "RES", TranslateToLang, False, Nothing)
            If Not strLang = "" Then
                ' The translated array returned here is fed back in, so the next call emits the
                ' same rows with translated third columns.
                objRes = BuildCSVresourceString(oResources.ResourceCollection, "RES", TranslateToLang, True, Nothing)
                strTemp = BuildCSVresourceString(oResources.ResourceCollection, "RES", TranslateToLang, False, objRes)
            End If
            SaveStringAsFile(strTemp, strError & "Resources.dat", False)
            ' The same text is saved twice, and Replace only turns the file name into
            ' Resources.csv.
            SaveStringAsFile(strTemp, strError & Replace("Resources.dat", "dat", "csv"), False)
            If HellHasNoFury Then
                Shell("notepad.exe " & Chr(34) & strError & "Resources.dat" & Chr(34))
            End If
        End If

        strTemp = ""
        ' Messages, labels, prompts and errors repeat the same steps as the resource section:
        ' build, optionally translate and rebuild, then save twice. Each uses its own type ID,
        ' which becomes the first column of every row.
        strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.Messages, "MESSAGE", TranslateToLang, False, Nothing)
        If Not strLang = "" Then
            objRes = BuildCSVresourceString(GLOB.AXLentAdmin.Messages, "MESSAGE", TranslateToLang, True, Nothing)
            strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.Messages, "MESSAGE", TranslateToLang, False, objRes)
        End If
        SaveStringAsFile(strTemp, strError & "Messages.dat", False)
        SaveStringAsFile(strTemp, strError & Replace("Messages.dat", "dat", "csv"), False)
        If HellHasNoFury Then
            Shell("notepad.exe " & Chr(34) & strError & "Messages.dat" & Chr(34))
        End If

        strTemp = ""
        strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.Labels, "LABEL", TranslateToLang, False, Nothing)
        If Not strLang = "" Then
            objRes = BuildCSVresourceString(GLOB.AXLentAdmin.Labels, "LABEL", TranslateToLang, True, Nothing)
            strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.Labels, "LABEL", TranslateToLang, False, objRes)
        End If
        SaveStringAsFile(strTemp, strError & "Labels.dat", False)
        SaveStringAsFile(strTemp, strError & Replace("Labels.dat", ".dat", ".csv"), False)
        If HellHasNoFury Then
            Shell("notepad.exe " & Chr(34) & strError & "Labels.dat" & Chr(34))
        End If

        strTemp = ""
        strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.YesNoQuestions, "PROMPT", TranslateToLang, False, Nothing)
        If Not strLang = "" Then
            objRes = BuildCSVresourceString(GLOB.AXLentAdmin.YesNoQuestions, "PROMPT", TranslateToLang, True, Nothing)
            strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.YesNoQuestions, "PROMPT", TranslateToLang, False, objRes)
        End If
        SaveStringAsFile(strTemp, strError & "Prompts.dat", False)
        SaveStringAsFile(strTemp, strError & Replace("Prompts.dat", ".dat", ".csv"), False)
        If HellHasNoFury Then
            Shell("notepad.exe " & Chr(34) & strError & "Prompts.dat" & Chr(34))
        End If

        strTemp = ""
        ' ERROR rows carry seven columns rather than three.
        strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.Errors, "ERROR", TranslateToLang, False, Nothing)
        If Not strLang = "" Then
            objRes = BuildCSVresourceString(GLOB.AXLentAdmin.Errors, "ERROR", TranslateToLang, True, Nothing)
            strTemp = BuildCSVresourceString(GLOB.AXLentAdmin.Errors, "ERROR", TranslateToLang, False, objRes)
        End If
        SaveStringAsFile(strTemp, strError & "Errors.dat", False)
        SaveStringAsFile(strTemp, strError & Replace("Errors.dat", ".dat", ".csv"), False)
        If HellHasNoFury Then
            Shell("notepad.exe " & Chr(34) & strError & "Errors.dat" & Chr(34))
        End If


    End Sub
    ''' <summary>
    ''' Returns a String of CRLF-terminated CSV rows. When ReturnTranslationString is True it
    ''' instead returns an array of translated values split from one translator call.
    ''' arrTranslations is matched to rows by position, so it must come from a call over the same
    ''' collection in the same order.
    ''' </summary>
    Private Function BuildCSVresourceString(ByRef clnResources As Collection, ByVal ObjectTypeID As String, ByVal LangCode As String, ByVal ReturnTranslationString As Boolean, Optional ByVal arrTranslations As Object = Nothing) As Object
        Dim objRes As Object
        Dim arrColumns As Object
        Dim strTranslationString As String
        Dim strTranslated As String
        Dim strResources As String
        Dim strDelimiter As String
        Dim intCnt As Integer = 0
        Dim oTrans As Object
        Dim strTranslatedText As String
        ' Non-error rows hold the ObjectID or type ID, then the key and the value. ERROR rows add
        ' number, source, help file and help context after the description.
        If Not ObjectTypeID = "ERROR" Then
            ReDim arrColumns(2)
        Else
            ReDim arrColumns(6)
        End If

        For Each objRes In clnResources
            With objRes
                If ObjectTypeID = "RES" Then
                    arrColumns(0) = .ObjectID
                Else
                    arrColumns(0) = ObjectTypeID
                End If
                arrColumns(1) = .Key
                If Not ObjectTypeID = "ERROR" Then
                    If IsNothing(arrTranslations) Then
                        ' Escapes the value for one CSV field: each CRLF becomes " \n\l " and each
                        ' comma becomes "\,", so a row never spans lines and the comma delimiter
                        ' stays unambiguous.
                        arrColumns(2) = Replace(.Value, vbCrLf, " \n\l ")
                        arrColumns(2) = Replace(arrColumns(2), ",", "\,")
                    Else
                        ' Row intCnt takes piece intCnt of the translation. If the translator
                        ' returned fewer pieces than there are rows, the remaining rows keep their
                        ' original value.
                        If Not intCnt > UBound(arrTranslations) Then
                            arrColumns(2) = Replace(Replace(Trim(arrTranslations(intCnt)), vbCrLf, " \n\l "), vbLf, " \n\l ")
                            ' Unescaping first keeps already escaped commas from being escaped
                            ' twice. For example, "a\, b" becomes "a, b" and then "a\, b" again,
                            ' not "a\\, b".
                            arrColumns(2) = Replace(Replace(arrColumns(2), "\,", ","), ",", "\,")
                        Else

                            'Fallback ';-) Translater hated something
                            arrColumns(2) = Replace(.Value, vbCrLf, " \n\l ")
                            arrColumns(2) = Replace(arrColumns(2), ",", "\,")
                        End If
                    End If
                Else
                    If IsNothing(arrTranslations) Then
                        ' Errors use DDescription(Nothing) as their text instead of Value, with
                        ' the same escaping and translation handling.
                        arrColumns(2) = Replace(.DDescription(Nothing), vbCrLf, " \n\l ")
                        arrColumns(2) = Replace(arrColumns(2), ",", "\,")
                    Else
                        If Not intCnt > UBound(arrTranslations) Then
                            arrColumns(2) = Replace(Replace(Trim(arrTranslations(intCnt)), vbCrLf, " \n\l "), vbLf, " \n\l ")
                            arrColumns(2) = Replace(Replace(arrColumns(2), "\,", ","), ",", "\,")
                        Else

                            'Fallback ';-) Translator hated something
                            arrColumns(2) = Replace(.DDescription(Nothing), vbCrLf, " \n\l ")
                            arrColumns(2) = Replace(arrColumns(2), ",", "\,")
                        End If
                    End If
                    arrColumns(3) = .Number
                    arrColumns(4) = .Source
                    arrColumns(5) = .HelpFile
                    arrColumns(6) = .HelpContext
                End If
                ' The text to translate is every third column joined with " _S_P_L_I_T_ " markers,
                ' escapes included. It is built in both modes but only used when translating.
                strTranslationString = strTranslationString & arrColumns(2) & " _S_P_L_I_T_ "
            End With
            strDelimiter = ","
            strTranslated = Array1DToString(arrColumns, strDelimiter, False, False)
            strResources = strResources & strTranslated & vbCrLf
            ' intCnt counts rows so that each row's position lines up with its element in
            ' arrTranslations.
            intCnt = intCnt + 1
        Next
        If ReturnTranslationString Then
            oTrans = CreateObject("WebTranslator.GoogleTranslate")
            ' Translates from EVDAVIA_SYSTEM_CULTURE to LangCode in a single request for the whole
            ' collection.
            strTranslatedText = oTrans.Translate(strTranslationString, EVDAVIA_SYSTEM_CULTURE, LangCode)
            strTranslatedText = cleanHTML(strTranslatedText)
            ' Splitting on the bare marker leaves the surrounding spaces on each piece, and the
            ' Trim in the rebuild removes them. The text after the last marker gives one extra
            ' trailing piece, so three rows produce a four-element array.
            BuildCSVresourceString = Split(strTranslatedText, "_S_P_L_I_T_")
        Else
            BuildCSVresourceString = strResources
        End If
    End Function
    ''' <summary>
    ''' Turns HTML entities found in the translator output back into plain characters before the
    ''' text is split into pieces.
    ''' </summary>
    Private Function cleanHTML(ByVal data As String) As String
        data = Replace(data, "&#39;", "'")
        data = Replace(data, "&quot;", Chr(34))
        ' "&amp; " must be replaced before "&amp;" so that the space after an ampersand is
        ' dropped. Reversing the order would leave the space in place.
        data = Replace(data, "&amp; ", "&")
        data = Replace(data, "&amp;", "&")
        ' Joins each percent sign to the character after it, so "% s" becomes "%s".
        data = Replace(data, "% ", "%")
        Return data
    End Function

End Module
