' Decides whether the user may perform actions by checking action IDs against two permission lists
' loaded from ADO recordsets: one keyed by object ID and action (OCE) and one keyed by action
' alone (FCE). Callers set the optimistic flags and the lists through ISecurityAssert. They then
' call a Permitted function for a yes or no answer, or an Assert sub that raises a named
' access-denied error. The Permitted functions record which action ID matched or failed last, and
' the Assert subs read those shared fields to name the denied function, so each Assert runs its
' Permitted check first.
Imports ADOR

Public Class CSecurityAsserter
    Implements PLLIB.ISecurityAssert

    ''' <summary>
    ''' Rows of the object permission list, searched for "objectID.actionID" strings; only read
    ''' while mblnOCEMatrixIsEmpty is False.
    ''' </summary>
    Dim mvntOCEMatrix As Object
    Dim mvntFCEMatrix As Object
    ''' <summary>
    ''' When True the lookup is skipped and the optimistic flag alone decides; an array from an
    ''' earlier load stays in the matrix field but is not consulted.
    ''' </summary>
    Dim mblnOCEMatrixIsEmpty As Boolean
    Dim mblnFCEMatrixIsEmpty As Boolean
    Dim mstrControlObjectType As String
    Dim mlngControlObjectTypeid As Integer
    ''' <summary>
    ''' The optimistic flags invert what a list means: when True a listed entry denies and anything
    ''' unlisted is allowed, when False a listed entry grants and anything unlisted is denied.
    ''' </summary>
    Dim mblnOptomisticFuncPermit As Boolean
    Dim mblnOptomisticObjPermit As Boolean
    ''' <summary>
    ''' Action IDs recorded by the last Permitted call; only used to pick the function description
    ''' in an access-denied error.
    ''' </summary>
    Dim mlngLastFoundFuncID As Integer
    Dim mlngLastNotFoundFuncID As Integer
    Dim mblnUsingNewSecurityManager As Boolean

    Dim mstrIntegratedAppName As String

    ''' <summary>
    ''' Text passed to the simplified OCE denial error when UsingNewSecurityManager is True.
    ''' </summary>
    Dim mstrReportAccessDeniedMessage As String

    WriteOnly Property ReportAccessDeniedMessage() As String
        Set(ByVal value As String)
            mstrReportAccessDeniedMessage = value
        End Set
    End Property


    WriteOnly Property UsingNewSecurityManager() As Boolean
        Set(ByVal value As Boolean)
            mblnUsingNewSecurityManager = value
        End Set
    End Property

    WriteOnly Property IntegratedAppName As String
        Set(value As String)
            mstrIntegratedAppName = value
        End Set
    End Property


    Private Property ControlObjectType() As String Implements PLLIB.ISecurityAssert.ControlObjectType
        Get
            ControlObjectType = mstrControlObjectType
        End Get
        Set(ByVal value As String)
            mstrControlObjectType = value
        End Set
    End Property

    Private Property OCEMatrix() As Object Implements PLLIB.ISecurityAssert.OCEMatrix
        Get
            OCEMatrix = mvntOCEMatrix
        End Get
        Set(ByVal Value As Object)
            Dim orsmatrix As Recordset
            Dim srsMatrix As _Recordset

            orsmatrix = Value
            srsMatrix = orsmatrix

            ' A closed recordset counts as an empty list and is not read.
            If srsMatrix.State <> ADOR.ObjectStateEnum.adStateOpen Then
                mblnOCEMatrixIsEmpty = True
            ElseIf srsMatrix.EOF And srsMatrix.BOF Then
                mblnOCEMatrixIsEmpty = True
            Else
                mblnOCEMatrixIsEmpty = False
                ' GetRows copies the rows into a two-dimensional array, which is passed through
                ' Array2DTo1D and stored; FindOCE searches that stored value with IsIn.
                mvntOCEMatrix = srsMatrix.GetRows
                mvntOCEMatrix = Array2DTo1D(mvntOCEMatrix, -1)
            End If

            srsMatrix = Nothing
            orsmatrix = Nothing
        End Set
    End Property

    Private Property ControlObjectTypeID() As Integer Implements PLLIB.ISecurityAssert.ControlObjectTypeID
        Get
            ControlObjectTypeID = mlngControlObjectTypeid
        End Get
        Set(ByVal value As Integer)
            mlngControlObjectTypeid = value
        End Set
    End Property

    Private Property FCEMatrix() As Object Implements PLLIB.ISecurityAssert.FCEMatrix
        Get
            FCEMatrix = mvntFCEMatrix
        End Get
        Set(ByVal Value As Object)
            Dim orsmatrix As Recordset
            Dim srsMatrix As ADOR._Recordset

            orsmatrix = Value
            srsMatrix = orsmatrix

            If srsMatrix.State <> ADOR.ObjectStateEnum.adStateOpen Then
                mblnFCEMatrixIsEmpty = True
            ElseIf srsMatrix.EOF And srsMatrix.BOF Then
                mblnFCEMatrixIsEmpty = True
            Else
                ' Same loading rules as OCEMatrix; FindFCE searches the stored value for bare
                ' action IDs.
                mblnFCEMatrixIsEmpty = False
                mvntFCEMatrix = srsMatrix.GetRows
                mvntFCEMatrix = Array2DTo1D(mvntFCEMatrix, -1)
            End If

            srsMatrix = Nothing
            orsmatrix = Nothing
        End Set
    End Property

    Private Property OptimisticFuncPermit() As Boolean Implements PLLIB.ISecurityAssert.OptimisticFuncPermit
        Get
            OptimisticFuncPermit = mblnOptomisticFuncPermit
        End Get
        Set(ByVal value As Boolean)
            mblnOptomisticFuncPermit = value
        End Set
    End Property

    Private Property OptimisticObjPermit() As Boolean Implements PLLIB.ISecurityAssert.OptimisticObjPermit
        Get
            OptimisticObjPermit = mblnOptomisticObjPermit
        End Get
        Set(ByVal value As Boolean)

            mblnOptomisticObjPermit = value
        End Set
    End Property

    ''' <summary>
    ''' Raises an error only when PermittedOCE refuses. The reported function is the action behind
    ''' the refusal: the listed denying action in optimistic mode, or the last action tried without
    ''' a grant in pessimistic mode.
    ''' </summary>
    Private Sub AssertPermittedOCE(ID As Integer, ByVal ActionID As Object, Optional Name As String = "") Implements PLLIB.ISecurityAssert.AssertPermittedOCE
        Dim vntFunctionIDs As Object
        Dim vntFunctionDescs As Object
        Dim varFunctionID As Integer
        Dim strFunctionDesc As String

        If Not ISecurityAssert_PermittedOCE(ID, ActionID) Then
            vntFunctionIDs = GetFuncTypeIDs(mlngControlObjectTypeid)
            vntFunctionDescs = GetFuncTypeDescs(mlngControlObjectTypeid)

            If mblnOptomisticObjPermit Then
                varFunctionID = mlngLastFoundFuncID
            Else
                varFunctionID = mlngLastNotFoundFuncID
            End If

            strFunctionDesc = GetDescOfID(varFunctionID, vntFunctionDescs, vntFunctionIDs, True)

            ' The new security manager path reports only the configured message text; the other
            ' path names the function, the object type, and the object's ID and name.
            If mblnUsingNewSecurityManager Then
                GLOB.AXLentAdmin.Errors("ACCESS_DENIED_OCE_SIMPLIFIED_MESSAGE").RaiseMe(mstrReportAccessDeniedMessage)
            Else
                GLOB.AXLentAdmin.Errors("ACCESS_DENIED_OCE").RaiseMe(strFunctionDesc, mstrControlObjectType, ID, Name)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Function-level counterpart of AssertPermittedOCE; it always raises the detailed
    ''' ACCESS_DENIED_FCE error, with no simplified variant.
    ''' </summary>
    Private Sub AssertPermittedFCE(ByVal ActionID As Object) Implements PLLIB.ISecurityAssert.AssertPermittedFCE
        Dim vntFunctionIDs As Object
        Dim vntFunctionDescs As Object
        Dim varFunctionID As Integer
        Dim strFunctionDesc As String

        If Not ISecurityAssert_PermittedFCE(ActionID) Then
            vntFunctionIDs = GetFuncTypeIDs(mlngControlObjectTypeid)
            vntFunctionDescs = GetFuncTypeDescs(mlngControlObjectTypeid)

            If mblnOptomisticFuncPermit Then
                varFunctionID = mlngLastFoundFuncID
            Else
                varFunctionID = mlngLastNotFoundFuncID
            End If

            strFunctionDesc = GetDescOfID(varFunctionID, vntFunctionDescs, vntFunctionIDs, True)

            GLOB.AXLentAdmin.Errors("ACCESS_DENIED_FCE").RaiseMe(strFunctionDesc, mstrControlObjectType)
        End If
    End Sub

    ''' <summary>
    ''' Example: ActionID {3, 7}, ID 12, with a list holding "12.7". In pessimistic mode the result
    ''' is True because 12.7 grants. In optimistic mode it is False because 12.7 is a denial entry.
    ''' </summary>
    Private Function ISecurityAssert_PermittedOCE(ID As Integer, ByVal ActionID As Object) As Boolean Implements PLLIB.ISecurityAssert.PermittedOCE
        ' Preset the recorded IDs to the first and last actions so an empty list still leaves a
        ' function to report; a pessimistic refusal on an empty list therefore reports the first
        ' action.
        mlngLastNotFoundFuncID = CInt(ActionID(LBound(ActionID)))
        mlngLastFoundFuncID = CInt(ActionID(UBound(ActionID)))

        If mblnOCEMatrixIsEmpty Then
            ISecurityAssert_PermittedOCE = IIf(Me.OptimisticObjPermit, True, False)
        ElseIf FindOCE(ID, ActionID) Then
            ' A hit inverts the default: it is a denial entry in optimistic mode and a grant in
            ' pessimistic mode.
            ISecurityAssert_PermittedOCE = IIf(Me.OptimisticObjPermit, False, True)
        Else
            ISecurityAssert_PermittedOCE = IIf(Me.OptimisticObjPermit, True, False)
        End If
    End Function

    ''' <summary>
    ''' Same decision as PermittedOCE, but the list is searched for action IDs alone, with no object
    ''' ID.
    ''' </summary>
    Private Function ISecurityAssert_PermittedFCE(ByVal ActionID As Object) As Boolean Implements PLLIB.ISecurityAssert.PermittedFCE
        mlngLastNotFoundFuncID = ActionID(LBound(ActionID))
        mlngLastFoundFuncID = ActionID(UBound(ActionID))

        If mblnFCEMatrixIsEmpty Then
            ISecurityAssert_PermittedFCE = IIf(Me.OptimisticFuncPermit, True, False)
        ElseIf FindFCE(ActionID) Then
            ISecurityAssert_PermittedFCE = IIf(Me.OptimisticFuncPermit, False, True)
        Else
            ISecurityAssert_PermittedFCE = IIf(Me.OptimisticFuncPermit, True, False)
        End If
    End Function

    ''' <summary>
    ''' Tries each action ID in order and stops at the first one listed for this object, so any one
    ''' listed action is enough. Each miss overwrites mlngLastNotFoundFuncID, so after a full miss
    ''' it holds the last action, for example 7 for {3, 7}.
    ''' </summary>
    Private Function FindOCE(ID As Integer, ByVal ActionID As Object) As Boolean
        Dim i As Integer

        ' A single action ID is wrapped in a one-element array so the loop handles both forms.
        If Not IsArray(ActionID) Then
            ActionID = {ActionID}
        End If

        For i = LBound(ActionID) To UBound(ActionID)
            ' Entries are matched as the object ID and action ID joined by a dot; ID 12 and action
            ' 7 give "12.7".
            If IsIn(mvntOCEMatrix, CStr(ID) & "." & ActionID(i)) Then
                mlngLastFoundFuncID = CInt(ActionID(i))
                FindOCE = True
                Exit For
            Else
                mlngLastNotFoundFuncID = CInt(ActionID(i))
            End If
        Next i
    End Function

    Private Function FindFCE(ByVal ActionID As Object) As Boolean
        Dim i As Integer

        If Not IsArray(ActionID) Then
            ActionID = {ActionID}
        End If

        For i = LBound(ActionID) To UBound(ActionID)
            ' Function entries carry no object part, so the action ID alone is looked up.
            If IsIn(mvntFCEMatrix, CStr(ActionID(i))) Then
                mlngLastFoundFuncID = ActionID(i)
                FindFCE = True
                Exit For
            Else
                mlngLastNotFoundFuncID = ActionID(i)
            End If
        Next i
    End Function
End Class
