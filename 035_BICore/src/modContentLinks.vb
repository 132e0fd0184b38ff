' Resolves the web links, link captions, help file location and menu captions the application
' shows, and translates form captions as each form loads. Each link and caption is chosen in the
' same order: under IsBICore the GIntegrator.WhiteLabelling values are used; otherwise
' GetContentURL returns a "Content" setting override if one is set, then the AllarixBI value or a
' default. GetWebURL and GetWebResourceName are the public entry points, and each dispatches on
' eWebContentItems to a private function per item. Load walks a form's simple controls and
' top-level menu items and replaces each caption with what GResourceManager returns. It then
' dismisses the splash and report initialisation screens held by GIntegrator.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility.VB6

Module modContentLinks
    ''' <summary>
    ''' These addresses are returned under IsAllarixBI by the matching Website* functions when no
    ''' "Content" override is set. The additional-reports address is different: GetWebURL returns it
    ''' as it stands for every install.
    ''' </summary>
    Private Const RALTAZA_WEBSITE_HOME As String = "www.contoso.example"
    Private Const RALTAZA_WEBSITE_ACADEMY As String = "http://university.contoso.example/acc/eu/home.htm"
    Private Const RALTAZA_WEBSITE_CONTACT_US As String = "http://www.contoso.example/company/contact_us"
    Private Const RALTAZA_WEBSITE_HELP As String = "www.google.co.za"
    Private Const RALTAZA_WEBSITE_KB As String = "http://community.contoso.example/knowledgebase/default.aspx"
    Private Const RALTAZA_WEBSITE_FORUM As String = "http://community.contoso.example/forums/"
    Private Const RALTAZA_WEBSITE_FEEDBACK As String = "http://feedback.contoso.example/frmSubmitIdea.aspx"
    Private Const TOOLS_WEBSITE_ADDITIONAL_REPORTS As String = "https://reports.contoso.example/report-utility/"

    ''' <summary>
    ''' GetHelpFileName returns this file name for every install that is not AllarixBI, BICore
    ''' included.
    ''' </summary>
    Private Const EVDAVIA_HELP_FILE_CORE_DEFAULT As String = "Evdavia.chm"

    ''' <summary>
    ''' GetHelpFileName returns this name for AllarixBI installs.
    ''' </summary>
    Private Const SAI_HELP_FILE_CORE As String = "BX56Aeng.chm"
    Private Const SAI_HELP_FILE_CORE_55 As String = "BX55Aeng.chm"
    Private Const SAI_HELP_FILE_CORE_60 As String = "BX60Aeng.chm"

    ''' <summary>
    ''' Numbering starts at 1, so eLearning is 2 and eAdditionalReports is 10. GetWebURL has a case
    ''' for every member.
    ''' </summary>
    Public Enum eWebContentItems
        eHomePage = 1
        eLearning
        eKnowledgebase
        eContactUs
        eUserForum
        eFeedback
        ePoweredBy
        eDataDictionary
        eHelpPage
        eAdditionalReports
    End Enum

    ''' <summary>
    ''' Each private function it calls makes its own IsBICore test, so one item can resolve to a
    ''' white-label value, a "Content" override, an AllarixBI constant or a default. A value outside
    ''' the enum matches no Case, and the function returns Nothing.
    ''' </summary>
    Public Function GetWebURL(ByVal WebItem As eWebContentItems) As String
        Select Case WebItem
            Case eWebContentItems.eHelpPage
                GetWebURL = WebsiteHelpPage
            Case eWebContentItems.eHomePage
                GetWebURL = WebsiteProduct
            Case eWebContentItems.eLearning
                GetWebURL = WebsiteAcademy
            Case eWebContentItems.eKnowledgebase
                GetWebURL = WebsiteKnowledgebase
            Case eWebContentItems.eContactUs
                GetWebURL = WebsiteContactUs
            Case eWebContentItems.eUserForum
                GetWebURL = WebsiteForum
            Case eWebContentItems.eFeedback
                GetWebURL = WebsiteFeedback
            Case eWebContentItems.ePoweredBy
                GetWebURL = WebsitePoweredBy
            Case eWebContentItems.eDataDictionary
                GetWebURL = DataDictionaryLink
            ' eAdditionalReports skips the IsBICore test and the override lookup entirely.
            Case eWebContentItems.eAdditionalReports
                GetWebURL = TOOLS_WEBSITE_ADDITIONAL_REPORTS
        End Select
    End Function

    Private Function WebsiteProduct() As String
        ' Under BICore, white-labelling values are used and the "Content" settings are never read.
        ' The other branch applies the settings override, then the AllarixBI/default choice.
        If IsBICore() = True Then
            WebsiteProduct = GIntegrator.WhiteLabelling.WebSiteHomeURL
        Else
            WebsiteProduct = GetContentURL("WebSite", _
                                           IsAllarixBI, _
                                           RALTAZA_WEBSITE_HOME, _
                                           "www.fabrikam.example/article.asp?CODE=HOME")
        End If
    End Function
    ''' <summary>
    ''' Follows the same order as WebsiteProduct: the white-label academy address under BICore;
    ''' otherwise the "Academy" override, then the AllarixBI constant, then the default.
    ''' </summary>
    Private Function WebsiteAcademy() As String
        If IsBICore() = True Then
            WebsiteAcademy = GIntegrator.WhiteLabelling.AcademyURL
        Else
            WebsiteAcademy = GetContentURL("Academy", _
                                            IsAllarixBI, _
                                            RALTAZA_WEBSITE_ACADEMY, _
                                            "www.fabrikam.example/article.asp?CODE=ACADEMY")
        End If
    End Function
    Private Function WebsiteKnowledgebase() As String
        If IsBICore() = True Then
            WebsiteKnowledgebase = GIntegrator.WhiteLabelling.KnowledgbaseURL
        Else
            WebsiteKnowledgebase = GetContentURL("Knowledgebase", _
                                                 IsAllarixBI, _
                                                 RALTAZA_WEBSITE_KB, _
                                                 "www.fabrikam.example/article.asp?CODE=KBSEARCH")
        End If
    End Function
    ''' <summary>
    ''' Under BICore there is no white-label contact address, so callers get an empty string.
    ''' </summary>
    Private Function WebsiteContactUs() As String
        If IsBICore() = True Then
            WebsiteContactUs = ""
        Else
            WebsiteContactUs = GetContentURL("ContactUs", _
                                             IsAllarixBI, _
                                             RALTAZA_WEBSITE_CONTACT_US, _
                                             "www.fabrikam.example/article.asp?CODE=CONTACTUS")
        End If
    End Function
    Private Function WebsiteForum() As String
        If IsBICore() = True Then
            WebsiteForum = GIntegrator.WhiteLabelling.OnlineForrumURL
        Else
            WebsiteForum = GetContentURL("Forum", _
                                         IsAllarixBI, _
                                         RALTAZA_WEBSITE_FORUM, _
                                         "www.fabrikam.example/article.asp?CODE=FORUM")
        End If
    End Function
    ''' <summary>
    ''' Under BICore the feedback link is always empty, just as the contact link is.
    ''' </summary>
    Private Function WebsiteFeedback() As String
        If IsBICore() = True Then
            WebsiteFeedback = ""
        Else
            WebsiteFeedback = GetContentURL("Feedback", _
                                            IsAllarixBI, _
                                            RALTAZA_WEBSITE_FEEDBACK, _
                                            "www.fabrikam.example")
        End If
    End Function
    ''' <summary>
    ''' Outside BICore the AllarixBI value and the default are the same constant, so only a "Help"
    ''' override in "Content" can change the result.
    ''' </summary>
    Private Function WebsiteHelpPage() As String
        If IsBICore() = True Then
            WebsiteHelpPage = GIntegrator.WhiteLabelling.HelpPageURL
        Else
            WebsiteHelpPage = GetContentURL("Help", _
                                            IsAllarixBI, _
                                            RALTAZA_WEBSITE_HELP, _
                                            RALTAZA_WEBSITE_HELP)
        End If
    End Function
    ''' <summary>
    ''' Returns the first of these that applies: the "Content" setting named by
    ''' OveridingINISettingName when it is non-empty, then ValueIfTestTrue when TestCondition is
    ''' true, then [Default]. For example, with no "Academy" override and IsAllarixBI true,
    ''' WebsiteAcademy gets RALTAZA_WEBSITE_ACADEMY; with IsAllarixBI false it gets the default
    ''' article address. The name functions reuse this for captions, so the result is not always a
    ''' URL.
    ''' </summary>
    Private Function GetContentURL(ByVal OveridingINISettingName As String, _
                                   ByVal TestCondition As Boolean, _
                                   ByVal ValueIfTestTrue As String, _
                                   ByVal [Default] As String) As String
        Dim strURL As String

        strURL = CStr(MapBlank(GAPP(OveridingINISettingName, "Content"), ""))
        ' Any non-empty string sorts after "", so this is a non-empty test. A setting made of a
        ' single space still counts as an override.
        If strURL > "" Then
            GetContentURL = strURL
        Else
            If TestCondition Then
                GetContentURL = ValueIfTestTrue
            Else
                GetContentURL = [Default]
            End If
        End If

    End Function

    ''' <summary>
    ''' Returns the caption that goes with the link GetWebURL gives for the same item. Only
    ''' eHomePage through eDataDictionary have a case here; eHelpPage, eAdditionalReports and any
    ''' other value fall through and return Nothing.
    ''' </summary>
    Public Function GetWebResourceName(ByVal WebItem As eWebContentItems) As String

        Select Case WebItem
            Case eWebContentItems.eHomePage
                GetWebResourceName = WebsiteProductName
            Case eWebContentItems.eLearning
                GetWebResourceName = WebsiteAcademyName
            Case eWebContentItems.eKnowledgebase
                GetWebResourceName = WebsiteKnowledgebaseName
            Case eWebContentItems.eContactUs
                GetWebResourceName = WebsiteContactUsName
            Case eWebContentItems.eUserForum
                GetWebResourceName = WebsiteForumName
            Case eWebContentItems.eFeedback
                GetWebResourceName = WebsiteFeedbackName
            Case eWebContentItems.ePoweredBy
                GetWebResourceName = WebsitePoweredByName
            Case eWebContentItems.eDataDictionary
                GetWebResourceName = DataDictionaryLinkName
        End Select

    End Function

    ''' <summary>
    ''' Captions follow the same pattern as the URLs: the white-label menu text under BICore;
    ''' otherwise a "Content" alias override, then a fixed caption under AllarixBI, then the
    ''' localized label. The GetLabel argument runs on every non-BICore call, even when the override
    ''' or the AllarixBI test discards its result, because arguments are evaluated before
    ''' GetContentURL runs.
    ''' </summary>
    Private Function WebsiteProductName() As String
        If IsBICore() = True Then
            WebsiteProductName = GIntegrator.WhiteLabelling.WebSiteHomeMenu
        Else
            WebsiteProductName = GetContentURL("WebSiteAlias", _
                                           IsAllarixBI, _
                                           "Contoso Online", _
                                           GLOB.AXLentAdmin.GetLabel("EVDAVIA_WEB_SITE_ALIAS", Nothing))
        End If

    End Function
    Private Function WebsiteAcademyName() As String
        If IsBICore() = True Then
            WebsiteAcademyName = GIntegrator.WhiteLabelling.AcademyMenu
        Else
            WebsiteAcademyName = GetContentURL("LearningAlias", _
                                                IsAllarixBI, _
                                                "Contoso University", _
                                                GLOB.AXLentAdmin.GetLabel("EVDAVIA_ACADEMY_WEB_SITE_ALIAS", Nothing))
        End If
    End Function
    Private Function WebsiteKnowledgebaseName() As String
        If IsBICore() = True Then
            WebsiteKnowledgebaseName = GIntegrator.WhiteLabelling.KnowledgbaseMenu
        Else
            WebsiteKnowledgebaseName = GetContentURL("KnowledgebaseAlias", _
                                                    IsAllarixBI, _
                                                    "Knowledgebase", _
                                                    GLOB.AXLentAdmin.GetLabel("EVDAVIA_WEB_INFO_BASE_ALIAS", Nothing))
        End If

    End Function
    ''' <summary>
    ''' Follows the same order as the other name functions, using the "HelpPageAlias" override and
    ''' the white-label help menu text.
    ''' </summary>
    Private Function WebsiteHelpPageName() As String
        If IsBICore() = True Then
            WebsiteHelpPageName = GIntegrator.WhiteLabelling.HelpPageMenu
        Else
            WebsiteHelpPageName = GetContentURL("HelpPageAlias", _
                                                    IsAllarixBI, _
                                                    "Help", _
                                                    GLOB.AXLentAdmin.GetLabel("EVDAVIA_HELP_WEB_SITE_ALIAS", Nothing))
        End If

    End Function
    ''' <summary>
    ''' Empty under BICore, as WebsiteContactUs is, so both the link and its caption are blank
    ''' there.
    ''' </summary>
    Private Function WebsiteContactUsName() As String
        If IsBICore() = True Then
            WebsiteContactUsName = ""
        Else
            WebsiteContactUsName = GetContentURL("ContactUsAlias", _
                                                 IsAllarixBI, _
                                                 "Contact Us", _
                                                 GLOB.AXLentAdmin.GetLabel("EVDAVIA_WEB_CONTACT_US_ALIAS", Nothing))
        End If
    End Function
    Private Function WebsiteForumName() As String
        If IsBICore() = True Then
            WebsiteForumName = GIntegrator.WhiteLabelling.OnlineForrumMenu
        Else
            WebsiteForumName = GetContentURL("ForumAlias", _
                                             IsAllarixBI, _
                                             "User Forum", _
                                             GLOB.AXLentAdmin.GetLabel("EVDAVIA_FORUM_WEB_SITE_ALIAS", Nothing))
        End If
    End Function
    ''' <summary>
    ''' Empty under BICore, as WebsiteFeedback is, so both the feedback link and its caption are
    ''' blank there.
    ''' </summary>
    Private Function WebsiteFeedbackName() As String
        If IsBICore() = True Then
            WebsiteFeedbackName = ""
        Else
            WebsiteFeedbackName = GetContentURL("FeedbackAlias", _
                                                IsAllarixBI, _
                                                "Give Us Feedback", _
                                                GLOB.AXLentAdmin.GetLabel("EVDAVIA_FEEDBACK_WEB_SITE_ALIAS", Nothing))
        End If
    End Function
    ''' <summary>
    ''' This is only non-empty under BICore with IncludePoweredByEvdavia set. Every other case
    ''' returns "".
    ''' </summary>
    Private Function WebsitePoweredBy() As String
        If IsBICore() = True Then
            If GIntegrator.WhiteLabelling.IncludePoweredByEvdavia = True Then
                WebsitePoweredBy = GIntegrator.WhiteLabelling.PoweredByEvdaviaWebPage
            Else
                WebsitePoweredBy = ""
            End If
        Else
            WebsitePoweredBy = ""
        End If
    End Function
    ''' <summary>
    ''' Makes the same two tests as WebsitePoweredBy, so this caption is non-empty only when the
    ''' link can be. The caption text comes from the POWERE_BY_ALC label.
    ''' </summary>
    Private Function WebsitePoweredByName() As String
        If IsBICore() = True Then
            If GIntegrator.WhiteLabelling.IncludePoweredByEvdavia = True Then
                WebsitePoweredByName = GLOB.AXLentAdmin.GetLabel("POWERE_BY_ALC", Nothing)
            Else
                WebsitePoweredByName = ""
            End If
        Else
            WebsitePoweredByName = ""
        End If
    End Function
    ''' <summary>
    ''' Outside BICore there is no data dictionary link at all.
    ''' </summary>
    Private Function DataDictionaryLink() As String
        If IsBICore = True Then
            DataDictionaryLink = GIntegrator.WhiteLabelling.DataDictionaryLink
        Else
            DataDictionaryLink = ""
        End If
    End Function

    ''' <summary>
    ''' The caption depends on the link. Under BICore an empty white-label DataDictionaryLink gives
    ''' "", and a non-empty one gives the fixed caption "Data Dictionary", so a blank link never
    ''' gets a visible caption.
    ''' </summary>
    Private Function DataDictionaryLinkName() As String
        If IsBICore Then
            DataDictionaryLinkName = IIf(DataDictionaryLink > "", "Data Dictionary", "")
        Else
            DataDictionaryLinkName = ""
        End If
    End Function

    ''' <summary>
    ''' AllarixBI uses its own help file. Every other install, BICore included, uses the default
    ''' file name.
    ''' </summary>
    Public Function GetHelpFileName() As String
        If IsAllarixBI() = True Then
            GetHelpFileName = SAI_HELP_FILE_CORE
        Else
            GetHelpFileName = EVDAVIA_HELP_FILE_CORE_DEFAULT
        End If
    End Function

    ''' <summary>
    ''' Builds the folder that GetHelpFilePathAndName joins with GetHelpFileName. The AllarixBI and
    ''' BICore branches add their own trailing backslash.
    ''' </summary>
    Public Function GetHelpFilePath() As String
        If IsAllarixBI() = True Then
            ' The AllarixBI test comes before the BICore test, so an install that passes both
            ' takes its help from the programs root folder and never from BIRES.
            GetHelpFilePath = WrapPath(GetRaltazaProgramsRootFolder(False)) & "Help\"
        ElseIf IsBICore() = True Then
            ' The BICore folder depends on the session language. For a language code of "fr" it is
            ' the executable's folder plus BIRES\HELP\fr\.
            GetHelpFilePath = WrapPath(My.Application.Info.DirectoryPath) & _
                              "BIRES\HELP\" & _
                              GSesh("@LANGCODE@") & "\"

            Dim strHelpFile As String

            ' GetHelpFilePath without parentheses reads this function's own return value; it is
            ' not a recursive call. So strHelpFile is the language folder plus the file name.
            ' Since IsAllarixBI was false to reach this branch, the name is
            ' EVDAVIA_HELP_FILE_CORE_DEFAULT.
            strHelpFile = GetHelpFilePath & _
                          GetHelpFileName()

            ' If the language folder lacks the help file, the path switches to the English folder.
            ' No existence check is made there.
            If Not DoesFileExist(strHelpFile, False) Then
                GetHelpFilePath = WrapPath(My.Application.Info.DirectoryPath) & _
                              "BIRES\HELP\en\"
            End If
        Else
            ' Every other install reads the help file directly from the executable's folder.
            GetHelpFilePath = WrapPath(My.Application.Info.DirectoryPath)
        End If
    End Function

    ''' <summary>
    ''' Both parts test IsAllarixBI, so they agree on the install type. For BICore the path may
    ''' already be the English fallback folder.
    ''' </summary>
    Public Function GetHelpFilePathAndName() As String
        GetHelpFilePathAndName = GetHelpFilePath() & GetHelpFileName()
    End Function

    ''' <summary>
    ''' Only F1 triggers anything: it opens help for Topic, which defaults to an empty string. Every
    ''' other key passes through untouched.
    ''' </summary>
    Public Sub ActionKeyCode(ByRef KeyCode As Short, _
                             ByRef Shift As Short, _
                             Optional ByRef FormX As System.Windows.Forms.Form = Nothing, _
                             Optional ByVal Topic As String = "")


        Select Case KeyCode
            Case System.Windows.Forms.Keys.F1
                OpenHelpTopic(Topic, Nothing, "", "")
        End Select

    End Sub

    ''' <summary>
    ''' Called with a form as it loads, to localize its captions and then dismiss start-up screens.
    ''' Non-Form objects, frmIxsaNixAdmin and frmPicker get only the trace messages.
    ''' </summary>
    Public Sub Load(ByRef frmX As Object)

        Dim ctrX As System.Windows.Forms.Control
        Dim fx As System.Windows.Forms.Form
        Dim sIndex As String
        Dim strX As String = String.Empty

        If gblnTracing Then
            TraceLogMsg("Loading " & frmX.Name, "CALL ROUTINE")
        End If

        ' frmIxsaNixAdmin and frmPicker are skipped entirely, so their captions, splash and report
        ' screen are left alone.
        If TypeOf frmX Is System.Windows.Forms.Form And _
           Not TypeOf frmX Is frmIxsaNixAdmin And _
           Not TypeOf frmX Is frmPicker Then

            fx = DirectCast(frmX, System.Windows.Forms.Form)

            ' fx.Controls holds only the form's direct children. Controls nested inside a GroupBox
            ' or other container are not visited here, though the GroupBox's own caption is
            ' translated.
            For Each ctrX In fx.Controls

                If TypeOf ctrX Is System.Windows.Forms.Label Or _
                   TypeOf ctrX Is System.Windows.Forms.GroupBox Or _
                   TypeOf ctrX Is System.Windows.Forms.CheckBox Or _
                   TypeOf ctrX Is System.Windows.Forms.Button Then

                    ' A control that belongs to a ButtonArray or LabelArray gets its array
                    ' position as a suffix, so position 2 becomes "(2)". Other controls get no
                    ' suffix.
                    sIndex = GetControlIndex(ctrX)
                    If sIndex > "" Then
                        sIndex = "(" & sIndex & ")"
                    End If

                    ' Each handled control adds one CRLF-terminated line to strX: the quoted form
                    ' name, the upper-cased control name plus its index, and the current caption,
                    ' e.g. "frmMain","LBLTITLE(2)","Total". The line is recorded before the
                    ' caption is replaced, so it holds the untranslated text.
                    strX = strX & "" & """" & fx.Name & """" & _
                                 ",""" & UCase(ctrX.Name) & sIndex & """" & _
                                 ",""" & ctrX.Text & """" & vbCrLf

                    ' GResourceManager gets the form name, the control name without the array
                    ' index, and the current caption, and its result becomes the caption.
                    ctrX.Text = GResourceManager(fx.Name, ctrX.Name, ctrX.Text)

                End If

            Next

            ' Only the top-level items of MainMenuStrip are processed; the items inside drop-down
            ' submenus are not reached by this loop.
            If Not fx.MainMenuStrip Is Nothing Then

                Dim i As Integer
                Dim menuX As System.Windows.Forms.ToolStripItem

                For i = 0 To fx.MainMenuStrip.Items.Count - 1
                    menuX = fx.MainMenuStrip.Items(i)

                    ' The menu suffix is the item's position in the strip, so it is never empty.
                    ' The first item is recorded as "(0)", and the test below always passes.
                    sIndex = CStr(i)
                    If sIndex > "" Then
                        sIndex = "(" & sIndex & ")"
                    End If

                    strX = strX & "" & """" & fx.Name & """" & _
                                 ",""" & UCase(menuX.Name) & sIndex & """" & _
                                 ",""" & menuX.Text & """" & vbCrLf

                    menuX.Text = GResourceManager(fx.Name, menuX.Name, menuX.Text)
                Next

            End If

            ' The splash is closed for every form this branch handles except mdiMain.
            ' frmIxsaNixAdmin and frmPicker never reach this point.
            If TypeOf frmX Is System.Windows.Forms.Form And _
               Not TypeOf frmX Is frmIxsaNixAdmin And _
               Not TypeOf frmX Is mdiMain Then

                If gblnTracing Then
                    TraceLogMsg("Attempt Close Splash", "CALL ROUTINE")
                End If

                ' GIntegrator must exist and report the splash as loaded before CloseSplash is
                ' called.
                If Not GIntegrator Is Nothing Then
                    If GIntegrator.SplashLoaded Then

                        ' On Error Resume Next stays in effect for the rest of Load. A failure in
                        ' CloseSplash, or in any later statement, is skipped instead of raised.
                        On Error Resume Next
                        GIntegrator.CloseSplash()

                        If gblnTracing Then
                            TraceLogMsg("Called Close Splash", "CALL ROUTINE")
                        End If

                    End If
                End If

            End If

            ' The report initialisation screen is hidden for every form this branch handles,
            ' mdiMain included, whenever GIntegrator reports it loaded.
            If Not GIntegrator Is Nothing Then
                If GIntegrator.ReportInitialiseScreenLoaded = True Then

                    If gblnTracing Then
                        TraceLogMsg("Attempt Close Report Init screen", "CALL ROUTINE")
                    End If
                    GIntegrator.HideReportInitialisationScreen()

                End If
            End If

            If strX > "" Then

            End If
        End If

        If gblnTracing Then
            TraceLogMsg("Exiting modContentLinks.Load", "CALL ROUTINE")
        End If


    End Sub

    ''' <summary>
    ''' Returns the index of objCtrl within a ButtonArray or LabelArray that its parent form exposes
    ''' as a property, or an empty string if there is none. It uses reflection to scan every
    ''' property of the parent's type. For each array property it compares the elements with objCtrl
    ''' by reference, from LBound to UBound. If several arrays hold the control, the last match
    ''' wins.
    ''' </summary>
    Private Function GetControlIndex(ByRef objCtrl As System.Windows.Forms.Control) As String

        Dim objField As System.Reflection.PropertyInfo
        Dim objFields As Object
        Dim intIDX As Integer
        Dim objParent As System.Windows.Forms.Form

        GetControlIndex = String.Empty

        ' objCtrl.Parent is assigned to a Form under Option Strict Off, so this relies on the
        ' control sitting directly on a form. That is the case when Load calls it.
        objParent = objCtrl.Parent

        objFields = objParent.GetType.GetProperties
        For Each objField In objFields
            ' Properties whose type has no base type, such as interfaces, are skipped before the
            ' type comparisons.
            If Not objField.PropertyType.BaseType Is Nothing Then

                If objField.PropertyType Is GetType(ButtonArray) Then

                    Dim objArray As ButtonArray

                    objArray = CType(objField.GetValue(objParent), ButtonArray)

                    ' Assigning objFields here does not change the outer For Each, which already
                    ' holds its own enumerator over the property array.
                    objFields = objArray.GetEnumerator

                    For intIDX = objArray.LBound To objArray.UBound

                        If objArray(intIDX) Is objCtrl Then
                            GetControlIndex = intIDX.ToString
                        End If

                    Next

                ElseIf objField.PropertyType Is GetType(LabelArray) Then

                    Dim objArray As LabelArray

                    objArray = CType(objField.GetValue(objParent), LabelArray)

                    objFields = objArray.GetEnumerator

                    For intIDX = objArray.LBound To objArray.UBound
                        If objArray(intIDX) Is objCtrl Then
                            GetControlIndex = intIDX.ToString
                        End If
                    Next

                End If

            End If

        Next

    End Function

    ''' <summary>
    ''' Turns CRLF-separated lines of comma-separated fields into a Collection of CControlResource
    ''' items keyed by each item's Key, and skips keys already present. For the line
    ''' frmA,LBLX(2),Name, the second field splits at "(" into "LBLX" for ControlName and "2" for
    ''' ControlIndeX, and the third field becomes Text.
    ''' </summary>
    Private Function ResourceStringToCollection(ByVal strX As String) As Collection

        'Added this function to create a collection
        'object from a hard-coded resource string.

        Dim objX As Object
        Dim objY As Object
        Dim intIDX As Integer
        Dim strFormID As String
        Dim strElementID As String
        Dim strValue As String
        Dim intPOS As Integer

        Dim objControlResourceString As CControlResource

        On Error GoTo errExit

        objX = Split(strX, vbCrLf)

        If IsArray(objX) Then

            ResourceStringToCollection = New Collection

            For intIDX = LBound(objX) To UBound(objX)

                objY = Split(objX(intIDX), ",")

                If IsArray(objY) Then

                    If UBound(objY) >= 0 Then

                        'Element
                        intPOS = InStr(objY(1), "(")
                        If intPOS > 0 Then
                            'Get index out
                            strFormID = Left(objY(1), intPOS - 1)
                            ' Replace strips the closing parenthesis, so "2)" becomes "2".
                            strElementID = Replace(Mid(objY(1), intPOS + 1), ")", "")
                        End If

                        'value
                        strValue = objY(2)

                        objControlResourceString = New CControlResource
                        With objControlResourceString
                            .ControlName = strFormID
                            .ControlIndeX = strElementID
                            .Text = strValue
                        End With

                        ' The key is checked first because Collection.Add raises an error on a
                        ' duplicate key. That error would jump to errExit and end the parse.
                        If Not IsInEditsCollection(ResourceStringToCollection, objControlResourceString.Key) Then
                            ResourceStringToCollection.Add(objControlResourceString, objControlResourceString.Key)
                        End If

                    End If
                End If
            Next
        End If

        Exit Function

' Inside the IDE execution stops here for debugging. Otherwise the function returns whatever
' collection it had built, which is Nothing if the failure came before the New Collection line.
errExit:

        If RunningInIDE() Then
            Stop
        Else
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Numbering starts at 1, and GetFileMenuName has a case for every member.
    ''' </summary>
    Public Enum eFileMenuItems
        eBackup = 1
        eChangeMetaData
        eCompactMetaData
        eChangeSoftUpdateFolder
        eConfigureInternet
        eExit
    End Enum
    ''' <summary>
    ''' Looks up the default caption label for the item. It then calls GResourceManager with
    ''' "FILEMENU" as the first argument and the label text as both the second and third, so the
    ''' lookup is keyed by the label text rather than by the enum value.
    ''' </summary>
    Public Function GetFileMenuName(ByVal FileMenuItem As eFileMenuItems) As String
        Select Case FileMenuItem
            Case eFileMenuItems.eBackup
                GetFileMenuName = GLOB.AXLentAdmin.GetLabel("FILE_MENU_DEF_CAPTION_BACKUP", Nothing)
            Case eFileMenuItems.eChangeMetaData
                GetFileMenuName = GLOB.AXLentAdmin.GetLabel("FILE_MENU_DEF_CATION_CHANGE_METADATA", Nothing)
            Case eFileMenuItems.eCompactMetaData
                GetFileMenuName = GLOB.AXLentAdmin.GetLabel("FILE_MENU_DEF_CATION_COMPACT_METADATA", Nothing)
            Case eFileMenuItems.eChangeSoftUpdateFolder
                GetFileMenuName = GLOB.AXLentAdmin.GetLabel("FILE_MENU_DEF_CATION_CHANGE_SOFT_UPDATE", Nothing)
            Case eFileMenuItems.eConfigureInternet
                GetFileMenuName = GLOB.AXLentAdmin.GetLabel("FILE_MENU_DEF_CATION_CHANGE_CONFIG_INTERNET", Nothing)
            Case eFileMenuItems.eExit
                GetFileMenuName = GLOB.AXLentAdmin.GetLabel("FILE_MENU_DEF_CATION_CHANGE_EXIT", Nothing)
        End Select
        GetFileMenuName = GResourceManager("FILEMENU", GetFileMenuName, GetFileMenuName)
    End Function

    Public Enum eWindowMenuItems
        eTileHorizontal = 1
        eTileVertical
        eCascade
    End Enum
    ''' <summary>
    ''' Uses the same two steps as GetFileMenuName, with "WINMENU" as the first GResourceManager
    ''' argument.
    ''' </summary>
    Public Function GetWinMenuName(ByVal WinMenuItem As eWindowMenuItems) As String
        Select Case WinMenuItem
            Case eWindowMenuItems.eTileHorizontal
                GetWinMenuName = GLOB.AXLentAdmin.GetLabel("WIN_MENU_DEF_CAPTION_TILE_HOR", Nothing)
            Case eWindowMenuItems.eTileVertical
                GetWinMenuName = GLOB.AXLentAdmin.GetLabel("WIN_MENU_DEF_CATION_TILE_VERT", Nothing)
            Case eWindowMenuItems.eCascade
                GetWinMenuName = GLOB.AXLentAdmin.GetLabel("WIN_MENU_DEF_CATION_CASCADE", Nothing)
        End Select
        GetWinMenuName = GResourceManager("WINMENU", GetWinMenuName, GetWinMenuName)
    End Function

    ''' <summary>
    ''' Numbering runs from 1 to 11. eBaseEdit has no Case in GetBaseMenuName, so it reaches
    ''' GResourceManager as Nothing.
    ''' </summary>
    Public Enum eBaseMenuItems
        eBaseFile = 1
        eBAseAction
        eBaseTools
        eBaseHelp
        eBaseEdit
        eBaseReport
        eBaseWindow
        eBaseInstance
        eBaseHelpRoot
        eBaseMainEdit
        eBaseOpen
    End Enum
    ''' <summary>
    ''' eBAseAction reads the ..._EDIT label and eBaseTools reads the ..._CUSTOM label, so enum
    ''' names and label keys do not match one to one. The result then goes through GResourceManager
    ''' with "BASEMENU".
    ''' </summary>
    Public Function GetBaseMenuName(ByVal BaseMenuItem As eBaseMenuItems) As String
        Select Case BaseMenuItem
            Case eBaseMenuItems.eBaseFile
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_FILE", Nothing)
            Case eBaseMenuItems.eBAseAction
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_EDIT", Nothing)
            Case eBaseMenuItems.eBaseHelpRoot
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_HELP_ROOT", Nothing)
            Case eBaseMenuItems.eBaseMainEdit
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_MAIN_EDIT", Nothing)
            Case eBaseMenuItems.eBaseTools
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_CUSTOM", Nothing)
            Case eBaseMenuItems.eBaseHelp
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_MAIN_HELP", Nothing)
            Case eBaseMenuItems.eBaseReport
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_MAIN_REPORT", Nothing)
            Case eBaseMenuItems.eBaseWindow
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_WINDOW", Nothing)
            Case eBaseMenuItems.eBaseInstance
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_MAIN_INSTANCE", Nothing)
            Case eBaseMenuItems.eBaseOpen
                GetBaseMenuName = GLOB.AXLentAdmin.GetLabel("BASE_MENU_DEF_CAPTION_OPEN", Nothing)
        End Select
        GetBaseMenuName = GResourceManager("BASEMENU", GetBaseMenuName, GetBaseMenuName)
    End Function

End Module
