Option Strict Off
Option Explicit On

''' <summary>
''' Which solution (integrated product) this run serves. The solution is the session's
''' "SolutionID" (set at startup); each product predicate compares it with that product's ID.
''' </summary>
Friend Module modSolutionAutoConnect

    Public Enum StartupSolutionID
        SID_VIP = 1
        SID_BICEVOLUTION = 2
        SID_EVDAVIAPAYROLL = 4
        SID_SAGE5 = 7
        SID_ACP = 9
        SID_PARTNER_2007 = 10
        SID_EXPRESS_2007 = 13
        SID_SOLBASE_RES = 14
        SID_SBANS = 15
        SID_BIAUDITOR = 17
        SID_BGP_2009 = 18
        SID_EXPRESS_2009 = 19
        SID_SBANZ = 20
        SID_WAGEEASY = 24
        SID_BIC_EVOLUTION_PAYROLL = 26
        SID_DCS = 27
        SID_BICSTART = 28
        SID_BICPARTNER = 29
        SID_PARTNER_V11 = 30
        SID_EXPRESS_V11 = 31
        SID_BIENGINE = 32
        SID_BICORE = 33
        SID_BIXPRESS = 34
        SID_SIM = 35
        SID_ALLARIXBI = 36
        SID_VIP_CLASSIC = 37
        SID_VIP_ESSENTIALS = 38
        SID_VISIPAY = 39
        SID_WORLDGEN_ESSENTIALS = 40
        SID_GM = 41
        SID_CICS = 42
        SID_DATACASH = 43
        SID_HDS_TRADING = 44
        SID_BIZMAC_SUPERMARKET = 45
        SID_MULTI_PRODUCT = 46
        SID_MYOB_ESSENTIALS = 47
        SID_MYOB_PREMIER = 48
        SID_SAGE50_US_2010 = 49
        SID_SAGE50_US_2012 = 50
        SID_SAGE50_US_2014 = 51
        SID_SYBIZ_VISION = 52
        SID_CALVEFEN_VISION = 53
        SID_RALTAZA = 54
        SID_EVDAVIA_STD = 55
        SID_EVDAVIA_WGE = 56
        SID_EVDAVIA_BSM = 57
        SID_ALLARIXBI55 = 58
        SID_ALLARIXBI56 = 59
        SID_ALLARIXBI60 = 60
        SID_WELDATO = 61
        SID_PASTEL_2007 = 62
    End Enum

    ''' <summary>
    ''' Older solution names still used by the splash screen.
    ''' </summary>
    Public Enum Solution
        PayrollOld = StartupSolutionID.SID_EVDAVIAPAYROLL
        BPDS11 = StartupSolutionID.SID_PARTNER_2007
        Payroll = StartupSolutionID.SID_BIAUDITOR
        BPDS12 = StartupSolutionID.SID_BGP_2009
        BPDS13 = StartupSolutionID.SID_EXPRESS_2007
    End Enum

    ''' <summary>
    ''' The session's solution; before the session exists the run is the core's own.
    ''' </summary>
    Private Function IsSolution(ByVal ParamArray IDs() As StartupSolutionID) As Boolean
        Dim lngID As Integer = StartupSolutionID.SID_BICORE
        If GSesh IsNot Nothing Then lngID = CInt(MapBlank(GSesh.Item("SolutionID"), StartupSolutionID.SID_BICORE))
        Return Array.IndexOf(IDs, CType(lngID, StartupSolutionID)) >= 0
    End Function

    Public Function IsBICore() As Boolean
        Return IsSolution(StartupSolutionID.SID_BICORE)
    End Function
    Public Function IsAllarixBI() As Boolean
        Return IsSolution(StartupSolutionID.SID_ALLARIXBI, StartupSolutionID.SID_ALLARIXBI55, StartupSolutionID.SID_ALLARIXBI56, StartupSolutionID.SID_ALLARIXBI60)
    End Function
    Public Function IsAllarixBI55() As Boolean
        Return IsSolution(StartupSolutionID.SID_ALLARIXBI55)
    End Function
    Public Function IsAllarixBI56() As Boolean
        Return IsSolution(StartupSolutionID.SID_ALLARIXBI56)
    End Function
    Public Function IsAllarixBI60() As Boolean
        Return IsSolution(StartupSolutionID.SID_ALLARIXBI60)
    End Function
    Public Function IsBIEngine() As Boolean
        Return IsSolution(StartupSolutionID.SID_BIENGINE)
    End Function
    Public Function IsVIPBIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_VIP, StartupSolutionID.SID_VIP_CLASSIC, StartupSolutionID.SID_VIP_ESSENTIALS)
    End Function
    Public Function IsPastelV11BIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_PARTNER_V11)
    End Function
    Public Function IsPastelXpressV11BIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_EXPRESS_V11)
    End Function
    Public Function IsPastel2007BIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_PASTEL_2007)
    End Function
    Public Function IsPastelXpress2007BIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_EXPRESS_2007)
    End Function
    Public Function IsPastel2009BIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_BGP_2009)
    End Function
    Public Function IsPastelXpress2009BIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_EXPRESS_2009)
    End Function
    Public Function IsPastelAuditorBIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_BIAUDITOR)
    End Function
    Public Function IsPastelPayrollBIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_EVDAVIAPAYROLL)
    End Function
    Public Function ISEvolutionBICProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_BICEVOLUTION)
    End Function
    Public Function IsEvolutionPayrollBICProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_BIC_EVOLUTION_PAYROLL)
    End Function
    Public Function IsSageBICProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_SAGE5, StartupSolutionID.SID_SAGE50_US_2010, StartupSolutionID.SID_SAGE50_US_2012, StartupSolutionID.SID_SAGE50_US_2014)
    End Function
    Public Function IsSybizVisionBIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_SYBIZ_VISION)
    End Function
    Public Function IsCalvefenVisionBIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_CALVEFEN_VISION)
    End Function
    Public Function IsGoldmineBIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_GM)
    End Function
    Public Function IsRaltazaBIProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_RALTAZA)
    End Function
    Public Function IsEvdaviaWGE() As Boolean
        Return IsSolution(StartupSolutionID.SID_EVDAVIA_WGE, StartupSolutionID.SID_WAGEEASY)
    End Function
    Public Function IsEvdaviaSTD() As Boolean
        Return IsSolution(StartupSolutionID.SID_EVDAVIA_STD)
    End Function
    Public Function IsEvdaviaDCS() As Boolean
        Return IsSolution(StartupSolutionID.SID_DCS)
    End Function
    Public Function IsEvdaviaSIM() As Boolean
        Return IsSolution(StartupSolutionID.SID_SIM)
    End Function
    Public Function IsEvdaviaSYP() As Boolean
        Return IsSolution(StartupSolutionID.SID_SBANS)
    End Function
    Public Function IsEvdaviaSBO() As Boolean
        Return IsSolution(StartupSolutionID.SID_SOLBASE_RES)
    End Function
    Public Function IsEvdaviaACP() As Boolean
        Return IsSolution(StartupSolutionID.SID_ACP)
    End Function
    Public Function IsEvdaviaBSM() As Boolean
        Return IsSolution(StartupSolutionID.SID_EVDAVIA_BSM)
    End Function
    Public Function IsEvdaviaAuditorProduct() As Boolean
        Return IsSolution(StartupSolutionID.SID_BIAUDITOR)
    End Function
    Public Function IsWeldaTo() As Boolean
        Return IsSolution(StartupSolutionID.SID_WELDATO)
    End Function

    ''' <summary>
    ''' Solutions whose product library the update system keeps current.
    ''' </summary>
    Public Function ProductUsesEvdaviaUpdateSystem() As Boolean
        Return IsBICore() Or IsAllarixBI() Or IsEvdaviaSTD()
    End Function

    ''' <summary>
    ''' Solutions whose installation is serialised through the serialisation server.
    ''' </summary>
    Public Function ProductUsesEvdaviaSerialisationSystem() As Boolean
        Return IsBICore() Or IsEvdaviaSTD() Or IsEvdaviaWGE()
    End Function

    Public Function ProductSupportsChangeReposLocation() As Boolean
        Return IsBICore() Or IsAllarixBI()
    End Function

End Module
