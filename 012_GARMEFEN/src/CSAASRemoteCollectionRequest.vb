' Tracks one remote data collection request in remote_data_collection_rq as its Status moves
' through the eWorkFlowStatus codes. The field map links contact, email, delivery and ETL request
' details to columns, and four of these are stored in generic extra_txt and extra_lng columns.
' GetListOfReadyForCollection joins these rows to the request table to find those whose collection
' has been actioned and whose request already has an output file. The connection string given to
' the constructor is reused by copies made through GetNewInstance and by that query.
Option Explicit On
Imports FENVELIN

Public Class CSAASRemoteCollectionRequest
    Inherits CDataEntity

#Region "Private Members"

    ''' <summary>
    ''' Starts as an empty string, unlike the other text fields, which stay Nothing until they are
    ''' set or loaded.
    ''' </summary>
    Private mstrName As String = ""
    Private mstrEmailTo As String
    Private mstrRequestor As String
    Private mlngStatus As Long
    Private mstrReturnEmail As String
    Private mstrPostURL As String
    Private mstrETLGuid As String
    Private mlngETLRequestID As Long
    Private mstrReturnFolder As String
    Private mstrDeliveryPassword As String
    Private mstrRequestorSerialNumber As String
    Private mlngRequestorSolutionID As Long
    Private mstrDescription As String
#End Region

    ''' <summary>
    ''' The codes are sparse: the non-error values are 0, 1, 3, 5 and 7, and the error values start
    ''' at 100. Code must compare against the named members rather than assume consecutive numbers.
    ''' </summary>
    Public Enum eWorkFlowStatus
        eCreated = 0
        eSentCollectionRq = 1
        eCollectionActioned = 3
        eCollectionReturnEmailed = 5
        eColected = 7
        eInvalidETL = 100
        eInvalidErrorEmailingToClient = 101
        eInvalidErrorEmailingReturn = 102
        eInvalidError = 103
    End Enum

    ''' <summary>
    ''' The optional string is passed through CSAASDB, and the base entity uses whatever
    ''' ConnectionString that object returns.
    ''' </summary>
    Public Sub New(Optional ByVal ConnectionString As String = "")
        MyBase.New("remote_data_collection_rq", "id", "ID", New CSAASDB(ConnectionString).ConnectionString, True)
    End Sub

#Region "Properties"

    Public Property Name As String
        Get
            Name = mstrName
        End Get
        Set(name As String)
            mstrName = name
        End Set
    End Property

    Public Property EmailTo As String
        Get
            EmailTo = mstrEmailTo
        End Get
        Set(email As String)
            mstrEmailTo = email
        End Set
    End Property

    Public Property ReturnEmail As String
        Get
            ReturnEmail = mstrReturnEmail
        End Get
        Set(email As String)
            mstrReturnEmail = email
        End Set
    End Property


    Public Property Requestor As String
        Get
            Requestor = mstrRequestor
        End Get
        Set(requestor As String)
            mstrRequestor = requestor
        End Set
    End Property

    ''' <summary>
    ''' Stored as Long rather than eWorkFlowStatus, so values outside the enum can be assigned and
    ''' saved.
    ''' </summary>
    Public Property Status As Long
        Get
            Status = mlngStatus
        End Get
        Set(status As Long)
            mlngStatus = status
        End Set
    End Property

    Public Property ETLRequestID As Long
        Get
            ETLRequestID = mlngETLRequestID
        End Get
        Set(requestID As Long)
            mlngETLRequestID = requestID
        End Set
    End Property

    Public Property PostURL As String
        Get
            PostURL = mstrPostURL
        End Get
        Set(postURL As String)
            mstrPostURL = postURL
        End Set
    End Property

    Public Property ETLGuid As String
        Get
            ETLGuid = mstrETLGuid
        End Get
        Set(postURL As String)
            mstrETLGuid = postURL
        End Set
    End Property

    Public Property ReturnFolder As String
        Get
            ReturnFolder = mstrReturnFolder
        End Get
        Set(returnFolder As String)
            mstrReturnFolder = returnFolder
        End Set
    End Property

    ''' <summary>
    ''' Persisted through the generic extra_txt_1 column, as the mappings below show.
    ''' </summary>
    Public Property DeliveryPassword As String
        Get
            DeliveryPassword = mstrDeliveryPassword
        End Get
        Set(password As String)
            mstrDeliveryPassword = password
        End Set
    End Property


    Public Property RequestorSerialNumber As String
        Get
            RequestorSerialNumber = mstrRequestorSerialNumber
        End Get
        Set(requestorSerial As String)
            mstrRequestorSerialNumber = requestorSerial
        End Set
    End Property

    Public Property RequestorSolutionID As Long
        Get
            RequestorSolutionID = mlngRequestorSolutionID
        End Get
        Set(requestorSolutionId As Long)
            mlngRequestorSolutionID = requestorSolutionId
        End Set
    End Property

    Public Property Description As String
        Get
            Description = mstrDescription
        End Get
        Set(description As String)
            mstrDescription = description
        End Set
    End Property

#End Region

    Public Overrides Sub AddChild(obj As Object)

    End Sub

    Public Overrides Function GetNewInstance() As Object
        ' Passes this instance's ConnectionString on, so copies created by the base class use the
        ' same database.
        GetNewInstance = New CSAASRemoteCollectionRequest(ConnectionString)
    End Function

    Protected Overrides Sub SetChildObjectExposers()
        'Nothing to add
    End Sub

    ''' <summary>
    ''' Property names map to differently named columns, for example Name to contact_name and
    ''' EmailTo to email; the last four entries reuse generic extra columns.
    ''' </summary>
    Protected Overrides Sub SetFieldPropertyMappings()
        MyBase.AddFieldPropertyMap("contact_name", "Name", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("status", "Status", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("requestor", "Requestor", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("email", "EmailTo", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("return_email", "ReturnEmail", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("post_url", "PostURL", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("etl_guid", "ETLGuid", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("request_id", "ETLRequestID", CData.SQLFormatEnum.eNumber)
        MyBase.AddFieldPropertyMap("return_folder", "ReturnFolder", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("extra_txt_1", "DeliveryPassword", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("extra_txt_2", "RequestorSerialNumber", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("extra_txt_3", "Description", CData.SQLFormatEnum.eString)
        MyBase.AddFieldPropertyMap("extra_lng_1", "RequestorSolutionID", CData.SQLFormatEnum.eNumber)
    End Sub

    Protected Overrides Sub SetForeignObjectExposers()

    End Sub

    Public Overrides Function SetMasterRelationShip(masterRelation As Object) As Object
        ' Returns Nothing without setting MasterRelation, unlike entities that record their master
        ' here.
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the result of GetDataArrayList for the joined query, not loaded
    ''' CSAASRemoteCollectionRequest objects; the selection holds every rdc column plus OutputFile.
    ''' </summary>
    Public Function GetListOfReadyForCollection() As ArrayList
        Dim dt As New CData(Me.ConnectionString)
        Dim rqList As New ArrayList
        ' The status filter is built from eCollectionActioned, so it selects rows with status 3.
        ' The inner join drops rows with no matching request, and the IS NOT NULL test keeps only
        ' those whose output file is recorded.
        GetListOfReadyForCollection = dt.GetDataArrayList("SELECT rdc.*, rq.OutputFile " &
                                                          "FROM remote_data_collection_rq rdc INNER JOIN request rq ON rdc.request_id = rq.id " &
                                                          "WHERE rdc.status = " & CStr(eWorkFlowStatus.eCollectionActioned) & " AND rq.OutPutFile IS NOT NULL")
    End Function




End Class
