' Supplies localised interface strings. Setting the language code to anything but en reads five
' .dat files from BIRES\<language>\ into keyed Collections. Item then looks strings up by object
' type and a normalised ID, falling back to the caller's default or to the ID itself. Until a
' language is set, the language is SYSTEM and Item returns the normalised ID without any lookup.
' Collections are only consulted once resources.dat has been found, which the ResourcePath getter
' records during loading; other entry points load per-module collections through an external
' loader object and build composite messages.
Option Explicit On

Imports ADODB
Imports System.IO
Partial Friend Class CStringResfactory
    Implements BICore._IStringResourceFactory

    ''' <summary>
    ''' Initial language value; while mstrLangID equals it, Item returns normalised IDs, and the
    ''' path properties point at a BIRES\SYSTEM\ folder.
    ''' </summary>
    Private Const CodedSystemLanguage As String = "SYSTEM"

    ''' <summary>
    ''' Selects which composite message GetComplexResource builds; only eUnlockOnCopyMessage and
    ''' eReportNameAndDescription use Arg1.
    ''' </summary>
    Public Enum eComplexResources
        eUnlockOnCopyMessage = 1
        eReportNameAndDescription = 2
        eReportTitleAndDescription = 3
        eReportLocked = 4
    End Enum
    ''' <summary>
    ''' Selects the file GetResourceCollection loads: the first three values map to resources3.dat,
    ''' the next three to resources2.dat, and ePLPLUGD to utils.dat.
    ''' </summary>
    Public Enum jalleLixCoreDLLModule
        ePLINOOUT = 1
        ePLSERIAL = 2
        ePLPLUGA = 3
        eGALVALIO = 4
        ePLPLUGE = 5
        ePLDRILL = 6
        ePLPLUGD = 7
    End Enum

    ''' <summary>
    ''' Current language code; it names the subfolder under BIRES that ResoucesRootFolder and every
    ''' path property read, so changing it redirects all later loads.
    ''' </summary>
    Dim mstrLangID As String

    Dim mobjEngReources As _IStringResourceFactory

    ''' <summary>
    ''' Set True by the ResourcePath getter once resources.dat exists; nothing here resets it, so it
    ''' stays True for the object's life even after switching to a language without that file.
    ''' </summary>
    Dim mblnResourceFileInUse As Boolean

    ''' <summary>
    ''' Each collection holds CResource items keyed "ObjectType:KEY" and is Nothing when its file
    ''' was missing or not returned as an array.
    ''' </summary>
    Dim mclnResources As Collection
    Dim mclnQuestions As Collection
    Dim mclnErrors As Collection
    Dim mclnLabels As Collection
    Dim mclnMessages As Collection

    ''' <summary>
    ''' Besides returning the path, this getter is what enables collection lookups in Item, so
    ''' LoadAllResources reads it before loading.
    ''' </summary>
    Private ReadOnly Property ResourcePath() As String
        Get
            If gblnTracing Then TraceLogMsg("In ResourcePath", "CALL ROUTINE")
            Dim lEng As String
            lEng = ResoucesRootFolder() & "resources.dat"
            If Not mblnResourceFileInUse Then
                If DoesFileExist(lEng, False) Then
                    mblnResourceFileInUse = True
                End If
            End If
            ResourcePath = lEng
        End Get

    End Property
    ''' <summary>
    ''' Like the other path properties, it is recomputed on every read and so follows the current
    ''' mstrLangID.
    ''' </summary>
    Private ReadOnly Property QuestionsPath() As String
        Get
            Dim lEng As String
            lEng = ResoucesRootFolder() & "Prompts.dat"

            QuestionsPath = lEng
        End Get
    End Property
    Private ReadOnly Property ErrorsPath() As String
        Get
            Dim lEng As String
            lEng = ResoucesRootFolder() & "Errors.dat"
            ErrorsPath = lEng
        End Get
    End Property
    Private ReadOnly Property MessagesPath() As String
        Get
            Dim lEng As String
            lEng = ResoucesRootFolder() & "Messages.dat"
            MessagesPath = lEng
        End Get
    End Property
    Private ReadOnly Property LabelsPath() As String
        Get
            Dim lEng As String
            lEng = ResoucesRootFolder() & "Labels.dat"
            LabelsPath = lEng
        End Get
    End Property

    ''' <summary>
    ''' Example: ID "Save (As) File" with type PROMPT is upper-cased, stripped of brackets and has
    ''' spaces turned to underscores, giving key "PROMPT:SAVE_AS_FILE" in mclnQuestions.
    ''' </summary>
    Private ReadOnly Property _IStringResourceFactory_Item(ObjectTypeID As String, ID As String, MissingDefault As String) As String Implements _IStringResourceFactory.Item
        Get


            Dim lRet As String
            Dim lCLn As Collection
            Dim lID As String
            ' Unrecognised object types fall back to mclnResources, but the key still carries the
            ' given type prefix, so it only matches rows whose first column holds that same type.
            If ObjectTypeID = "RESOURCE" Then
                lCLn = mclnResources
            ElseIf ObjectTypeID = "PROMPT" Then
                lCLn = mclnQuestions
            ElseIf ObjectTypeID = "MESSAGE" Then
                lCLn = mclnMessages
            ElseIf ObjectTypeID = "ERROR" Then
                lCLn = mclnErrors
            ElseIf ObjectTypeID = "LABEL" Then
                lCLn = mclnLabels
            Else
                lCLn = mclnResources
            End If
            lID = UCase(ID)
            lID = Replace(lID, "(", "")
            lID = Replace(lID, ")", "")
            lID = Replace(lID, " ", "_")
            ' In the SYSTEM language the normalised ID itself is the result, with no collection
            ' access.
            If mstrLangID = CodedSystemLanguage Then
                lRet = lID
            Else
                If mblnResourceFileInUse Then
                    If IsInEditsCollection(lCLn, ObjectTypeID & ":" & lID) Then
                        lRet = lCLn.Item(ObjectTypeID & ":" & lID).value
                    Else
                        ' Under the IDE a miss is prefixed with "MISSING:" so untranslated strings
                        ' stand out; at runtime the default is shown plain.
                        If RunningInIDE() Then
                            lRet = "MISSING:" & MissingDefault
                        Else
                            lRet = MissingDefault
                        End If
                    End If
                Else
                    lRet = MissingDefault
                End If
            End If
            ' When nothing usable came back, the caller's original ID, not the normalised form, is
            ' returned.
            If lRet <= "" Then
                lRet = ID
            End If
            _IStringResourceFactory_Item = lRet

        End Get

    End Property


    ''' <summary>
    ''' Switches to the language's folder under BIRES and, for a language other than the system's
    ''' own (en), loads its resource files.
    ''' </summary>
    Private WriteOnly Property _IStringResourceFactory_LangaugeCode As String Implements _IStringResourceFactory.LangaugeCode
        Set(value As String)
            ' The assignment must come first because RunningInSystemLocale and every path used by
            ' LoadAllResources read mstrLangID.
            mstrLangID = value
            If Not _IStringResourceFactory_RunningInSystemLocale Then LoadAllResources(True)
        End Set
    End Property

    ''' <summary>
    ''' Exposes the live mclnResources reference, which is Nothing before loading or if
    ''' resources.dat could not be read.
    ''' </summary>
    Public ReadOnly Property ResourceCollection() As Collection
        Get
            ResourceCollection = mclnResources
        End Get
    End Property
    Private ReadOnly Property _IStringResourceFactory_RunningInSystemLocale As Boolean Implements _IStringResourceFactory.RunningInSystemLocale
        Get
            ' The comparison ignores case, so "EN" or "En" count as the system locale; the initial
            ' SYSTEM value does not.
            _IStringResourceFactory_RunningInSystemLocale = UCase(mstrLangID) = UCase("en")

        End Get

    End Property


    ''' <summary>
    ''' Starting in the SYSTEM language lets Item answer without any files until a language code is
    ''' assigned.
    ''' </summary>
    Private Sub Class_Initialize()
        mstrLangID = CodedSystemLanguage
        mobjEngReources = New CStringResFactoryENG
    End Sub

    Public Sub New()
        Class_Initialize()
    End Sub

    Private Function ResoucesRootFolder() As String

        Dim lRet As String
        lRet = BIRESFolder() & mstrLangID & "\"
        ResoucesRootFolder = lRet

    End Function

    ''' <summary>
    ''' The last assignment in each branch wins, so both branches return BIRES\ beneath the
    ''' application directory.
    ''' </summary>
    Private Function BIRESFolder() As String
        Dim lRet As String
        If RunningInIDE() Then
            lRet = "C:\EvdaviaSIM\BIRES\"
            lRet = "C:\SourceSafe\Evdavia\BIRES\"
            lRet = WrapPath(My.Application.Info.DirectoryPath) & "BIRES\"


        Else
            lRet = WrapPath(My.Application.Info.DirectoryPath) & "BIRES\"
        End If
        BIRESFolder = lRet
    End Function
    Private Sub LoadResource()

    End Sub

    ''' <summary>
    ''' Returns Nothing, not an empty Collection, when the file is missing or
    ''' GIntegrator.ResourceStrings does not return an array; LoadAllResources stores that Nothing
    ''' directly in the member fields.
    ''' </summary>
    Private Function LoadResourceCollection(ByVal File As String) As Collection
        On Error GoTo ErrLbl
        If gblnTracing Then TraceLogMsg("Start Load Resource File : " & File, "CALL ROUTINE")
        If gblnTracing Then TraceLogMsg("@ : " & TimeToMillisecond, "CALL ROUTINE")
        Dim lRet As Collection
        Dim lData As Object
        Dim lCnt As Integer
        Dim lKey As String
        Dim lCLn As Collection
        Dim lLatestKey As String
        lCLn = New Collection
        If Not DoesFileExist(File, False) Then
            If gblnTracing Then TraceLogMsg("Missing Resource File : " & File, "CALL ROUTINE")
            lCLn = Nothing
        Else
            Dim lblnReady As Boolean
            lblnReady = True
            If gblnTracing Then TraceLogMsg("arrData2 = GIntegrator.ResourceStrings(File)", "CALL ROUTINE")
            lData = GIntegrator.ResourceStrings(File)

            If IsArray(lData) Then

                ' Records once in the integration session that file-based resources are in use.
                If Not IsInCollection(GIntegrationSesh.GetCollection, "@USINGRESOURCEFILES@") Then
                    If gblnTracing Then TraceLogMsg("@USINGRESOURCEFILES@=YES", "CALL ROUTINE")
                    GIntegrationSesh("@USINGRESOURCEFILES@") = "YES"
                End If
                If gblnTracing Then TraceLogMsg("Resource Count : " & File & " : " & UBound(lData), "CALL ROUTINE")
                ' Each row is read as column 0 object type, column 1 key, column 2 text; the key
                ' joins the first two with a colon, matching the key Item builds.
                For lCnt = LBound(lData) To UBound(lData)
                    lKey = lData(lCnt, 0) & ":" & lData(lCnt, 1)
                    lLatestKey = lKey
                    ' Only the first row for a key is added; later duplicates are skipped instead
                    ' of making Collection.Add raise.
                    If Not IsInEditsCollection(lCLn, lKey) Then
                        lCLn.Add(GetResObj(lData(lCnt, 0), lData(lCnt, 1), lData(lCnt, 2)), lKey)
                    End If
                Next
            Else
                lCLn = Nothing
            End If
        End If
        lRet = lCLn

        If gblnTracing Then TraceLogMsg("End Load Resource File : " & File, "CALL ROUTINE")
        If gblnTracing Then TraceLogMsg("@ : " & TimeToMillisecond, "CALL ROUTINE")
        LoadResourceCollection = lRet
        Exit Function
' Any failure is re-raised with the file name and, if a row had been reached, the last key
' processed, to help locate the bad row.
ErrLbl:
        If gblnTracing Then TraceLogMsg("Error loading resource file :  " & File & vbCrLf & vbCrLf & Err.Description & IIf(lLatestKey > "", vbCrLf & vbCrLf & "Last resource loaded was: " & lLatestKey, ""), "CALL ROUTINE")
        Err.Raise(vbObjectError, "", "Error loading resource file :  " & File & vbCrLf & vbCrLf & Err.Description & IIf(lLatestKey > "", vbCrLf & vbCrLf & "Last resource loaded was: " & lLatestKey, ""))

    End Function
    Private Function GetResObj(ByVal ObjectID As String, ByVal ResKey As String, ByVal ResVal As String) As CResource
        Dim lRet As New CResource
        With lRet
            .ObjectID = ObjectID
            .Key = ResKey
            ' The spaced forms are replaced before the bare marker so surrounding spaces vanish:
            ' "Line one \n\l Line two" becomes two lines with no stray spaces, which the reverse
            ' order would leave behind.
            ResVal = Replace(ResVal, " \n\l ", vbCrLf)
            ResVal = Replace(ResVal, " \n\l", vbCrLf)
            ResVal = Replace(ResVal, "\n\l ", vbCrLf)
            ResVal = Replace(ResVal, "\n\l", vbCrLf)

            .Value = ResVal
        End With
        GetResObj = lRet
        lRet = Nothing
    End Function
    ''' <summary>
    ''' FromFile True reads all five collections from the language folder; False takes four
    ''' collections from GLOB.AXLentAdmin and leaves mclnResources as it was.
    ''' </summary>
    Private Sub LoadAllResources(ByVal FromFile As Boolean)

        If FromFile Then
            ' Reading ResourcePath here, before any collection is loaded, is what sets
            ' mblnResourceFileInUse.
            SplashStatus(GLL("STAT_LOADING_OBJ", ResourcePath))
            mclnResources = LoadResourceCollection(ResourcePath)

            SplashStatus(GLL("STAT_LOADING_OBJ", QuestionsPath))
            mclnQuestions = LoadResourceCollection(QuestionsPath)
            SplashStatus(GLL("STAT_LOADING_OBJ", MessagesPath))
            mclnMessages = LoadResourceCollection(MessagesPath)
            SplashStatus(GLL("STAT_LOADING_OBJ", ErrorsPath))
            mclnErrors = LoadResourceCollection(ErrorsPath)
            SplashStatus(GLL("STAT_LOADING_OBJ", LabelsPath))
            mclnLabels = LoadResourceCollection(LabelsPath)

        Else
            SplashStatus(GLL("STAT_LOADING_OBJ", GLL("OBJ_PROMPTS", Nothing)))
            mclnQuestions = GLOB.AXLentAdmin.YesNoQuestions
            SplashStatus(GLL("STAT_LOADING_OBJ", GLL("OBJ_MESSAGES", Nothing)))
            mclnMessages = GLOB.AXLentAdmin.Messages
            SplashStatus(GLL("STAT_LOADING_OBJ", GLL("OBJ_ERRORS", Nothing)))
            mclnErrors = GLOB.AXLentAdmin.Errors
            SplashStatus(GLL("STAT_LOADING_OBJ", GLL("OBJ_LABELS", Nothing)))
            mclnLabels = GLOB.AXLentAdmin.Labels
        End If


    End Sub
    ''' <summary>
    ''' Reloads from GLOB.AXLentAdmin rather than from files, regardless of the current language.
    ''' </summary>
    Friend Sub ForceResourceLoad()

        LoadAllResources(False)

    End Sub
    ''' <summary>
    ''' Uses the language code passed in, not mstrLangID, and unlike LoadResourceCollection returns
    ''' an empty Collection when the module is unmapped or its file is missing.
    ''' </summary>
    Friend Function GetResourceCollection(ByVal [Module] As jalleLixCoreDLLModule, ByVal languageCode As String) As Collection

        If gblnTracing Then TraceLogMsg("GetResourceCollection : " & [Module], "CALL ROUTINE")
        Dim lRootfolder As String
        Dim lFileName As String
        Dim resLoader As Object
        Dim lCnt As Integer = 0

        Dim lFromColumnOffset As Integer = 1
        Dim lToColumnOffset As Integer = 2


        lRootfolder = BIRESFolder() & languageCode & "\"
        If [Module] = jalleLixCoreDLLModule.ePLINOOUT Then
            lFileName = "resources3.dat"
        ElseIf [Module] = jalleLixCoreDLLModule.ePLSERIAL Then
            lFileName = "resources3.dat"
        ElseIf [Module] = jalleLixCoreDLLModule.ePLPLUGA Then
            lFileName = "resources3.dat"
        ElseIf [Module] = jalleLixCoreDLLModule.eGALVALIO Then
            lFileName = "resources2.dat"
        ElseIf [Module] = jalleLixCoreDLLModule.ePLPLUGE Then
            lFileName = "resources2.dat"
        ElseIf [Module] = jalleLixCoreDLLModule.ePLDRILL Then
            lFileName = "resources2.dat"
        ElseIf [Module] = jalleLixCoreDLLModule.ePLPLUGD Then
            lFileName = "utils.dat"

        End If
        ' The resources2 and resources3 files are read with columns 2 and 3 as the from/to
        ' offsets; utils.dat keeps the defaults 1 and 2, and lCnt stays 0 in both cases.
        If LCase(lFileName) = "resources2.dat" Or LCase(lFileName) = "resources3.dat" Then
            lCnt = 0
            lFromColumnOffset = 2
            lToColumnOffset = 3
        End If
        Dim lRet As Collection

        If lFileName <= "" Then
            lRet = New Collection
        Else

            If DoesFileExist(lRootfolder & lFileName, False) Then
                If gblnTracing Then TraceLogMsg("GetResourceCollection : Loading " & lRootfolder & lFileName & " for Module : " & [Module], "CALL ROUTINE")

                ' Loading is delegated to a late-bound PLRESOURCE.ResourceLoader object whose
                ' CorePath is set to the application folder before the call.
                resLoader = TryGetObject("PLRESOURCE.ResourceLoader", True, "CANT_GET_OBJECT")
                resLoader.CorePath = WrapPath(My.Application.Info.DirectoryPath)
                lRet = resLoader.LoadResourceCollection(lRootfolder & lFileName, lCnt, lFromColumnOffset, lToColumnOffset)
                resLoader = Nothing
            Else
                If gblnTracing Then TraceLogMsg("GetResourceCollection : " & lRootfolder & lFileName & " does not exist. Module Load : " & [Module], "CALL ROUTINE")
                lRet = New Collection
            End If
        End If
        GetResourceCollection = lRet
        lRet = Nothing
    End Function
    Private Function LoadFileContents(ByVal File As String)


    End Function

    Public Function GetComplexResource(ResType As eComplexResources, Optional Arg1 As String = "") As String
        If gblnTracing Then TraceLogMsg("GetComplexResource", "CALL ROUTINE")
        Dim lFile As String
        Dim lRet As String
        ' A resources5.dat in the current language folder overrides embedded str102; either way
        ' the text is trimmed and {0} is replaced by Arg1.
        If ResType = eComplexResources.eUnlockOnCopyMessage Then
            lFile = WrapPath(ResoucesRootFolder()) & "resources5.dat"
            If DoesFileExist(lFile, False) Then
                lRet = GetFileAsString(lFile)
            Else
                lRet = My.Resources.str102
            End If
            lRet = Replace(Trim(lRet), "{0}", Arg1)
        ElseIf ResType = eComplexResources.eReportNameAndDescription Then
            lRet = My.Resources.str103
            lRet = Replace(Trim(lRet), "{0}", Arg1)

        ElseIf ResType = eComplexResources.eReportTitleAndDescription Then
            ' Title and locked texts come from embedded resources as they are, without trimming or
            ' {0} substitution; an unmatched ResType returns Nothing.
            lRet = My.Resources.str104

        ElseIf ResType = eComplexResources.eReportLocked Then
            lRet = My.Resources.str105

        End If
        GetComplexResource = lRet
    End Function

End Class
