Imports ADOR
Imports PLLIB

''' <summary>
''' Builds an ISecurityAssert for one login and one object type from the settings set on this
''' factory.
''' </summary>
Public Class PLSecurerFactory
    Private mstrCoreEXEName As String
    Private mstrIntegrationKey As String
    Private mblnUsingNewSecurityManager As Boolean
    Private mstrIntegratedAppName As String
    Private mstrReportAccessDeniedMessage As String

    ''' <summary>
    ''' Holds the last culture code assigned; the setter also passes it on to
    ''' TrySetResourceCollection straight away.
    ''' </summary>
    Private mstrCultureCode As String

    Public WriteOnly Property Culturecode() As String
        Set(ByVal Value As String)
            mstrCultureCode = Value
            ' Runs on every assignment, so setting the same culture twice calls
            ' TrySetResourceCollection twice with the same value.
            TrySetResourceCollection(mstrCultureCode)
        End Set
    End Property

    Public WriteOnly Property CoreEXEName() As String
        Set(ByVal Value As String)
            mstrCoreEXEName = Value
        End Set
    End Property

    Public WriteOnly Property IntegratorKey() As String
        Set(ByVal Value As String)
            mstrIntegrationKey = Value
        End Set
    End Property

    Public WriteOnly Property UsingNewSecurityManager() As Boolean
        Set(ByVal Value As Boolean)
            mblnUsingNewSecurityManager = Value
        End Set
    End Property

    Public WriteOnly Property IntegratedAppName() As String
        Set(ByVal Value As String)
            mstrIntegratedAppName = Value
        End Set
    End Property

    Public WriteOnly Property ReportAccessDeniedMessage() As String
        Set(ByVal Value As String)
            mstrReportAccessDeniedMessage = Value
        End Set
    End Property

    ''' <summary>
    ''' Once GData exists, later assignments are ignored entirely: neither the connection string nor
    ''' the SQL Server flag changes.
    ''' </summary>
    Public WriteOnly Property ConnectionString() As String
        Set(ByVal Value As String)
            ' GData is created only once, so whichever object receives a connection string first
            ' decides the connection.
            If GData Is Nothing Then
                GData = New CData
                GData.ConnectionString = Value

                'Set server flag
                If InStr(UCase(Value), "PROVIDER=SQLOLEDB") > 0 Or InStr(UCase(Value), "DRIVER={SQL SERVER}") > 0 Then
                    gblnUsingSQLServerSVD = True
                Else
                    gblnUsingSQLServerSVD = False
                End If

            End If

        End Set
    End Property


    ''' <summary>
    ''' SecurerType is a plain Integer compared against eMetaDataObjectType values. Each call builds
    ''' a new asserter and, for the known types, runs the role and matrix lookups again for the
    ''' given login. For example, passing the Folder value gives an asserter for Folder checked
    ''' under ReporManager.
    ''' </summary>
    Public Function GetSecurer(ByVal SecurerType As Integer, ByVal LoginID As Integer) As PLLIB.ISecurityAssert

        ' Report-side object types are checked against ReporManager and admin types against
        ' AdministratorTool.
        Select Case SecurerType
            Case eMetaDataObjectType.Root
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.Root, eGUITool.ReporManager)
            Case eMetaDataObjectType.Connection
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.Connection, eGUITool.ReporManager)
            Case eMetaDataObjectType.Container
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.Container, eGUITool.ReporManager)
            Case eMetaDataObjectType.Folder
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.Folder, eGUITool.ReporManager)
            Case eMetaDataObjectType.Report
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.Report, eGUITool.ReporManager)
            Case eMetaDataObjectType.AdminRoot
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.AdminRoot, eGUITool.AdministratorTool)
            Case eMetaDataObjectType.AdminConnection
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.AdminConnection, eGUITool.AdministratorTool)
            Case eMetaDataObjectType.AdminContainer
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.AdminContainer, eGUITool.AdministratorTool)
            Case eMetaDataObjectType.AdminConnType
                Return GetIxmerixSecurityAsserter(LoginID, eMetaDataObjectType.AdminConnType, eGUITool.AdministratorTool)
            ' Any other type gets an empty asserter instead of an error.
            Case Else
                Return GetEmptySecurityAsserter()
        End Select

    End Function


    ''' <summary>
    ''' Returns a new CEmptySecurityAsserter on every call rather than a shared one, so no state
    ''' carries over between callers.
    ''' </summary>
    Private Function GetEmptySecurityAsserter() As ISecurityAssert
        Return (New CEmptySecurityAsserter)
    End Function


    ''' <summary>
    ''' Builds a fully configured CSecurityAsserter for one login, object type and tool. It copies
    ''' this factory's settings onto the asserter, so those properties must be set before GetSecurer
    ''' is called.
    ''' </summary>
    Private Function GetIxmerixSecurityAsserter(ByVal LoginID As Integer, ByVal ObjectTypeID As eMetaDataObjectType, ByVal Tool As eGUITool) As PLLIB.ISecurityAssert
        Dim blnOptimisticFuncPermit As Boolean
        Dim blnOptimisticObjPermit As Boolean
        Dim rstOCEMatrix As Recordset
        Dim rstFCEMatrix As Recordset
        Dim asserter As ISecurityAssert

        ' Both optimistic flags are computed first because each is stored on the asserter and also
        ' passed to its matrix query.
        blnOptimisticFuncPermit = IsOptimisticRoleFunc(LoginID, Tool)
        blnOptimisticObjPermit = IsOptimisticRoleObj(LoginID, Tool)

        ' The object is created as CSecurityAsserter even though the variable is typed as the
        ' interface, which is why the CType cast below succeeds.
        asserter = New CSecurityAsserter

        ' These three settings exist only on CSecurityAsserter, so they are set through the
        ' concrete type before the interface members.
        With CType(asserter, CSecurityAsserter)
            .IntegratedAppName = mstrIntegratedAppName

            .UsingNewSecurityManager = mblnUsingNewSecurityManager

            .ReportAccessDeniedMessage = mstrReportAccessDeniedMessage
        End With

        With asserter
            .ControlObjectTypeID = ObjectTypeID
            ' Stores a description alongside the numeric type ID, taken from
            ' GetSecurableObjectTypeDescThis for the same ObjectTypeID.
            .ControlObjectType = GetSecurableObjectTypeDescThis(ObjectTypeID)
            .OptimisticFuncPermit = blnOptimisticFuncPermit
            .OptimisticObjPermit = blnOptimisticObjPermit
            ' The object flag goes with the OCE matrix and the function flag with the FCE matrix;
            ' swapping them would query each matrix with the wrong optimistic setting.
            rstOCEMatrix = GetOCEMatrix(LoginID, ObjectTypeID, blnOptimisticObjPermit)
            ' The recordset is closed just after this assignment, so anything OCEMatrix keeps from
            ' it has to stay usable once the recordset is closed.
            .OCEMatrix = rstOCEMatrix
            ' Only an open recordset is closed here.
            If rstOCEMatrix.State = ADOR.ObjectStateEnum.adStateOpen Then rstOCEMatrix.Close()
            rstOCEMatrix = Nothing
            ' Built only after the OCE recordset is released, so the two matrix recordsets are
            ' never held open together in this method.
            rstFCEMatrix = GetFCEMatrix(LoginID, ObjectTypeID, blnOptimisticFuncPermit)
            .FCEMatrix = rstFCEMatrix
            ' Same pattern as the OCE matrix: assign first, then close only if open, then drop the
            ' local reference.
            If rstFCEMatrix.State = ADOR.ObjectStateEnum.adStateOpen Then rstFCEMatrix.Close()
            rstFCEMatrix = Nothing
        End With

        ' Returned through the interface, so callers see only the ISecurityAssert members, not the
        ' three concrete-only settings.
        Return asserter
    End Function

End Class
