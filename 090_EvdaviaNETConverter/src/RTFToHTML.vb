Imports System.Windows.Forms

Public Class RTFToHTML

    Private Const LANGRESKEY_ERR_CONVERTING As String = "ERR_CONVERTING_RTF_TO_HTML"

    Public Function ConvertWithItensoConverter(sRTF As String) As String

        ' The RTF is converted by RtfPipe, which writes each paragraph with margin 0, so
        ' consecutive paragraphs are not pushed apart.
        Return RtfPipe.Rtf.ToHtml(sRTF)

    End Function


    Public Function Convert(sRTF As String) As String

        '
        'This procedure actually relies on Microsoft Word!
        '

        Dim oApp As Object = Nothing
        ' Passed to Quit as the SaveChanges argument; 0 closes Word without saving or prompting.
        Dim nFalse As Object = 0
        Dim sHTML As String = ""

        Try

            'fire up an instance of MS Word
            oApp = CreateObject("Word.application", "")
            oApp.Visible = False

            'create a new document
            oApp.Documents.Add()

            'set the RTF to the clipboard
            'paste it in
            'select the whole thing
            'and copy it again
            Dim oDO As DataObject = New DataObject
            oDO.SetData("Rich Text Format", sRTF)
            ' This replaces whatever the user had on the clipboard, and Clipboard calls need an
            ' STA thread.
            Clipboard.SetDataObject(oDO)
            oApp.Windows(1).Selection.Paste()
            oApp.Windows(1).Selection.WholeStory()
            oApp.Windows(1).Selection.Copy()

            'strip the beginning of the html.  The clipboard for Rich Text says
            'it is HTML but there's crap at the beginning of it, so strip up to
            'the beginning of the <html> tag
            Dim s As String = CStr(Clipboard.GetData(DataFormats.Html))
            ' If the clipboard holds no "<html", IndexOf returns -1 and Substring throws; the
            ' Catch below rewraps that.
            sHTML = s.Substring(s.IndexOf("<html")).Replace("Ã‚", "").Replace("Â", "") 'Ã‚ and Â na zacatku html se objevují s conversí přes Word

            'close application
            If Not oApp Is Nothing Then
                ' Quit and release the COM object so the hidden Word process exits instead of
                ' lingering.
                oApp.Quit(nFalse)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oApp)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oApp)
                GC.Collect()
                GC.WaitForPendingFinalizers()
                oApp = Nothing
            End If


        Catch ex As Exception

            'close application
            If Not oApp Is Nothing Then
                oApp.Quit(nFalse)
                System.Runtime.InteropServices.Marshal.ReleaseComObject(oApp)
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(oApp)
                GC.Collect()
                GC.WaitForPendingFinalizers()
                oApp = Nothing
            End If

            ' A localized format must keep {0}; only the inner message survives, not the exception
            ' itself.
            Throw New Exception(String.Format(GetResValue(LANGRESKEY_ERR_CONVERTING, "An error occurred converting Rich Text to HTML. The error was : {0}"), ex.Message))

        End Try

        Return sHTML

    End Function

End Class
