''' <summary>
''' Wraps rows of the instance table as a browsable, editable, deletable node under an optional
''' parent. Refresh must run before navigation or field reads. It sets Level to the parent's Level
''' plus one (0 without a parent) and closes any open recordset. It then queries instance newest id
''' first, adding WHERE report_id = parent ID (e.g. 42), or, when session flag SQLCESVD is set,
''' loads the whole table and applies that condition as a Filter. ID, Name, SSeek and OOpen act on
''' the current row; OOpen opens its Path as an Excel workbook or raises FILE_NOT_EXIST. Update and
''' Delete hand Me to shared routines.
''' </summary>
Friend Class CXLentInstance
    Implements PLLIB.IBrowsable
    Implements PLLIB.IEditable
    Implements PLLIB.IDescribable
    Implements PLLIB.IDeletable
    Implements PLLIB.IDisplay

    Private rstData As ADODB.Recordset

    'parents
    Private moParent As PLLIB.IBrowsable
    Private moChildren As PLLIB.IBrowsable

    Private mlngExplorerLevel As Integer

#Region "Constructor and Destructor"

    Private Sub Class_Terminate()
        On Error Resume Next

        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing

    End Sub

#End Region


#Region "IBrowsable"

    ReadOnly Property child() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            child = Nothing
        End Get

    End Property

    ReadOnly Property Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get

        End Get
    End Property

    Sub MoveLast() Implements PLLIB.IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub
    Sub MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub
    ReadOnly Property EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property
    ReadOnly Property BOF() As Boolean Implements PLLIB.IBrowsable.BOF

        Get
            BOF = rstData.BOF
        End Get
    End Property

    ReadOnly Property NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            NoData = rstData.EOF And _
                     rstData.BOF
        End Get
    End Property

    Sub MovePrevious() Implements PLLIB.IBrowsable.MovePrevious
    End Sub

    Sub MoveNext() Implements PLLIB.IBrowsable.MoveNext

        rstData.MoveNext()


    End Sub


    Sub Refresh() Implements PLLIB.IBrowsable.Refresh
        Dim lstrSQL As String

        If moParent IsNot Nothing Then
            Level = moParent.Level + 1
        Else
            Level = 0
        End If

        If rstData IsNot Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If


        If Not GSesh("SQLCESVD") Then

            lstrSQL = "SELECT * " & vbNewLine & _
                    "FROM instance " & vbNewLine

            'if level is set to get reports for a parent attribute then constrain
            'the sql string with the attrid
            If moParent IsNot Nothing Then
                lstrSQL = lstrSQL & "WHERE report_id = " & Parent.ID & vbNewLine
            End If

            lstrSQL = lstrSQL & "ORDER BY id DESC" & vbNewLine

            'get the recordset

            rstData = GData.GetUpdateableRecordset(lstrSQL, "")

        Else
            rstData = GData.GetUpdateableRecordsetForWholeTable("instance")
            If moParent IsNot Nothing Then
                rstData.Filter = "report_id = " & Parent.ID
            End If
        End If

    End Sub

    Function SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        'seek the ID - if the seek fails
        '(ie can't find it) then put the recordset to EOF
        rstData.MoveFirst()
        SeekRecordsetByFieldValue(rstData, "ID", ID)

        SSeek = rstData.EOF = False


    End Function

    Public Sub OOpen()
        'Start Excel and open the workbook.
        Dim objXL_Book As Object
        Dim lstrFilePath As String

        lstrFilePath = RawData.Fields("Path").Value

        If DoesFileExist(lstrFilePath, False) Then
            objXL_Book = goIxsaNixFactory(True, True, True, True).Workbooks.Open(lstrFilePath)

            If Not objXL_Book Is Nothing Then
                With objXL_Book
                    .Application.Visible = True
                    .Application.WindowState = Microsoft.Office.Interop.Excel.XlWindowState.xlMaximized
                    .ActiveSheet.Activate()
                    .Application.ScreenUpdating = True
                End With
            End If
        Else
            GLOB.AXLentAdmin.Errors("FILE_NOT_EXIST").RaiseMe(lstrFilePath)
        End If

        objXL_Book = Nothing

    End Sub

#End Region

#Region ""
    ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    ReadOnly Property ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    ReadOnly Property Name() As String Implements PLLIB.IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    Property Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    ReadOnly Property TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            TypeKEY = "Instance"
        End Get
    End Property

    ReadOnly Property TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_REPORT_INSTANCE", Nothing)
        End Get
    End Property

    ReadOnly Property Explain() As Object Implements PLLIB.IDescribable.Explain
        Get

        End Get
    End Property

    ReadOnly Property Help() As Object Implements PLLIB.IDescribable.Help
        Get

        End Get
    End Property

    ReadOnly Property Description() As Object Implements PLLIB.IDescribable.Description
        Get
            Description = GLOB.AXLentAdmin.Labels("D_INSTANCE").Value
        End Get
    End Property

    ReadOnly Property LargeIcon() As stdole.StdPicture Implements PLLIB.IDisplay.LargeIcon
        Get

        End Get
    End Property

    ReadOnly Property SmallIcon() As System.Drawing.Icon Implements PLLIB.IDisplay.SmallIcon
        Get
            Return TryGetIcon(Me.TypeKEY)
        End Get
    End Property

    Public ReadOnly Property EditFields() As Collection Implements PLLIB.IEditable.EditFields
        'function returns a collection of cField instances
        'that represent all the fields and their properties
        Get
            Dim lcolReturn As New Collection

            With lcolReturn
                .Add(FieldFactory("ID", "Instance ID", 3, 100, 6, False, Nothing, Nothing, ""), "id")
                .Add(FieldFactory("name", "Instance", 200, 255, 6, False, Nothing, Nothing, ""), "name")
                .Add(FieldFactory("path", "Location", 200, 255, 6, False, Nothing, Nothing, ""), "path")
                .Add(FieldFactory("report_id", "Parent Report ID", 200, 255, 6, False, Nothing, Nothing, ""), "report_id")
                .Add(FieldFactory("run_by_id", "Run By ID", 3, 100, 6, False, Nothing, Nothing, ""), "run_by_id")
                .Add(FieldFactory("run_parameters", "Parameters Supplied", 200, 255, 8, False, Nothing, Nothing, ""), "run_parameters")
                .Add(FieldFactory("run_server_name", "Run On Server", 200, 255, 6, False, Nothing, Nothing, ""), "run_server_name")
                .Add(FieldFactory("started_at", "Launch Time (@Server)", 200, 255, 6, False, Nothing, Nothing, ""), "started_at")
                .Add(FieldFactory("completed_at", "Completion Time (@Server)", 200, 255, 6, False, Nothing, Nothing, ""), "completed_at")
                .Add(FieldFactory("exit_code", "Process Exit Code", 200, 255, 6, False, Nothing, Nothing, ""), "exit_code")
                .Add(FieldFactory("error_desc", "Process Error", 200, 255, 6, False, Nothing, Nothing, ""), "error_desc")
                .Add(FieldFactory("run_time_seconds", "Process Time (seconds)", 200, 255, 6, False, Nothing, Nothing, ""), "run_time_seconds")

            End With

            Return lcolReturn
        End Get
    End Property

    ReadOnly Property Preview() As stdole.StdPicture Implements PLLIB.IDisplay.Preview
        Get

        End Get
    End Property

#End Region

#Region ""

    Sub Update(ByVal Fields As Collection) Implements PLLIB.IEditable.Update
        'NOTE: uses shared routine
        msub_IEditable_Update(Fields, Me, False, False, "", Nothing, True)
    End Sub

    Sub Delete() Implements PLLIB.IDeletable.Delete
        'NOTE: uses shared routine
        DeleteIBrowsableAndChildren(Me, Nothing)
    End Sub

#End Region

End Class
