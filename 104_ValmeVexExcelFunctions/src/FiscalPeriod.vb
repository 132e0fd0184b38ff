''' <summary>
''' Plain data holder for one fiscal period of a company, identified by year and period number and
''' carrying its start and end dates; each property only reads and writes its backing field.
''' </summary>
Class FiscalPeriod

#Region "Public properties"
    Public Property Company() As String
        Get
            Return _Company
        End Get
        Set(ByVal Value As String)
            _Company = Value
        End Set
    End Property

    Public Property Year() As Integer
        Get
            Return _Year
        End Get
        Set(ByVal Value As Integer)
            _Year = Value
        End Set
    End Property

    Public Property Period() As Integer
        Get
            Return _Period
        End Get
        Set(ByVal Value As Integer)
            _Period = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing ties StartDate to EndDate or limits Period, so callers must supply consistent
    ''' values.
    ''' </summary>
    Public Property StartDate() As Date
        Get
            Return _StartDate
        End Get
        Set(ByVal Value As Date)
            _StartDate = Value
        End Set
    End Property

    Public Property EndDate() As Date
        Get
            Return _EndDate
        End Get
        Set(ByVal Value As Date)
            _EndDate = Value
        End Set
    End Property
#End Region

#Region "Private Variables"
    Private _Company As String
    Private _Year As Integer
    Private _Period As Integer
    Private _StartDate As Date
    Private _EndDate As Date
#End Region
End Class
