''' <summary>
''' Presents the rows of the software_package_type table as a PLLIB.IBrowsable cursor over one ADODB
''' recordset. Refresh must run first: it fetches configuration data once, sets Level to the
''' parent's Level plus one (zero with no parent), closes any earlier recordset and loads every row,
''' highest id first. The navigation members and the ID, Name, BOF, EOF and NoData properties all
''' read or move that shared recordset. ConnectionType builds a connection-type browser positioned
''' on the current row's connection_type_id. Children always returns Nothing.
''' </summary>
Friend Class CXLentSystemPackageType
    Implements PLLIB.IBrowsable
    ''provides system assets vocbulary
    ''** instance variables in this class file
    Private rstData As ADODB.Recordset
    Private moParent As PLLIB.IBrowsable ' need to qualify parent always with this class as well... see Parent Property code as well
    Private moChildren As PLLIB.IBrowsable
    Private mlngExplorerLevel As Integer
    Private mobjConfigData As CData

    ''' <summary>
    ''' Errors are ignored so that cleanup still releases both references even if closing the
    ''' recordset fails.
    ''' </summary>
    Private Sub Class_Terminate()
        On Error Resume Next
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing
        mobjConfigData = Nothing
    End Sub
    Private ReadOnly Property PLLIB_IBrowsable_BOF() As Boolean Implements PLLIB.IBrowsable.BOF
        Get
            PLLIB_IBrowsable_BOF = rstData.BOF
        End Get
    End Property
    Private ReadOnly Property PLLIB_IBrowsable_Children() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Children
        Get
            PLLIB_IBrowsable_Children = Nothing
        End Get
    End Property
    Private ReadOnly Property PLLIB_IBrowsable_Item(ByVal Name As String) As Object Implements PLLIB.IBrowsable.Item
        Get

        End Get
    End Property
    Private ReadOnly Property PLLIB_IBrowsable_EOF() As Boolean Implements PLLIB.IBrowsable.EOF
        Get
            PLLIB_IBrowsable_EOF = rstData.EOF
        End Get
    End Property
    Private ReadOnly Property PLLIB_IBrowsable_ID() As Integer Implements PLLIB.IBrowsable.ID
        Get
            ' Reads the current row, so calling it at BOF or EOF raises an ADO error.
            PLLIB_IBrowsable_ID = rstData.Fields("ID").Value
        End Get
    End Property
    ''' <summary>
    ''' Written only by Refresh, which derives it from the parent's level.
    ''' </summary>
    Private Property Level() As Integer Implements PLLIB.IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property
    Private ReadOnly Property PLLIB_IBrowsable_Name() As String Implements PLLIB.IBrowsable.Name
        Get
            PLLIB_IBrowsable_Name = rstData.Fields("Name").Value 'rs not allowed to submit a sql statement that combines the name from version and field from items....
        End Get
    End Property
    Private ReadOnly Property PLLIB_IBrowsable_NoData() As Boolean Implements PLLIB.IBrowsable.NoData
        Get
            ' True only for an empty result, such as a table with no rows.
            PLLIB_IBrowsable_NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    Private Property PLLIB_IBrowsable_Parent() As PLLIB.IBrowsable Implements PLLIB.IBrowsable.Parent
        Get
            PLLIB_IBrowsable_Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property
    ''' <summary>
    ''' Hands out the same recordset object, not a copy; ConnectionType reads the current row
    ''' through it.
    ''' </summary>
    Private ReadOnly Property RawData() As ADOR.Recordset Implements PLLIB.IBrowsable.RawData
        Get
            RawData = rstData
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_TypeKEY() As String Implements PLLIB.IBrowsable.TypeKEY
        Get
            PLLIB_IBrowsable_TypeKEY = "SystemPackageType"
        End Get
    End Property

    Private ReadOnly Property PLLIB_IBrowsable_TypeName() As String Implements PLLIB.IBrowsable.TypeName
        Get
            ' The display name comes from the admin object's label lookup, while TypeKEY stays a
            ' fixed key.
            PLLIB_IBrowsable_TypeName = GLOB.AXLentAdmin.GetLabel("OBJ_SYS_PACK_TYPE", Nothing)
        End Get
    End Property

    Public ReadOnly Property ConnectionType() As CXLentConTyp
        Get
            ' A Static local keeps its value between calls, but it is cleared after each Get
            ' below, so every read builds and refreshes a new browser.
            Static mIxsaNixConTyp As PLLIB.IBrowsable
            If mIxsaNixConTyp Is Nothing Then
                mIxsaNixConTyp = New CXLentConTyp
                ' The flag is set before Refresh so that the load runs with it in effect.
                XCast.CastXConTyp(mIxsaNixConTyp).UseConfigSVD = True
                mIxsaNixConTyp.Refresh()
                ' A null connection_type_id becomes 0; the SSeek result is not checked, so an id
                ' with no match leaves that browser at EOF.
                mIxsaNixConTyp.SSeek(MapNull(Me.RawData.Fields("connection_type_id").Value, 0))
            End If
            ' The IBrowsable variable is converted to CXLentConTyp on assignment, which fails if
            ' it holds any other type.
            ConnectionType = mIxsaNixConTyp
            mIxsaNixConTyp = Nothing
        End Get
    End Property

    Private Sub PLLIB_IBrowsable_MoveFirst() Implements PLLIB.IBrowsable.MoveFirst
        rstData.MoveFirst()
    End Sub
    Private Sub PLLIB_IBrowsable_MoveLast() Implements PLLIB.IBrowsable.MoveLast
        rstData.MoveLast()
    End Sub
    Private Sub PLLIB_IBrowsable_MoveNext() Implements PLLIB.IBrowsable.MoveNext
        rstData.MoveNext()
    End Sub
    Private Sub PLLIB_IBrowsable_MovePrevious() Implements PLLIB.IBrowsable.MovePrevious

    End Sub
    Private Sub PLLIB_IBrowsable_Refresh() Implements PLLIB.IBrowsable.Refresh
        Dim strSQL As String
        ' The configuration source is fetched once, on the first Refresh, and reused after that.
        If mobjConfigData Is Nothing Then
            mobjConfigData = ConfigData()
        End If
        If Not moParent Is Nothing Then
            Me.Level = moParent.Level + 1
        Else
            Me.Level = 0
        End If
        ' Closing the old recordset first keeps only one open at a time when Refresh is called
        ' again.
        If Not rstData Is Nothing Then
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If

        strSQL = "SELECT * " & vbNewLine & _
            "FROM software_package_type " & vbNewLine
        ' Sorting descending puts the highest id on the first row, so MoveFirst lands there.
        strSQL = strSQL & "ORDER BY id DESC" & vbNewLine

        rstData = mobjConfigData.GetUpdateableRecordset(strSQL, "")
    End Sub
    ''' <summary>
    ''' Starts at the first row and searches forward by ID, returning True when a row matches: with
    ''' ids 9, 7, 5, SSeek(5) stops on the third row and returns True, while SSeek(4) runs to EOF
    ''' and returns False.
    ''' </summary>
    Private Function PLLIB_IBrowsable_SSeek(ByVal ID As Integer) As Boolean Implements PLLIB.IBrowsable.SSeek
        ' MoveFirst raises an error on an empty recordset, so callers should check NoData first.
        rstData.MoveFirst()
        rstData.Find(" ID = " & ID, 0, ADODB.SearchDirectionEnum.adSearchForward)
        PLLIB_IBrowsable_SSeek = Not rstData.EOF
    End Function
End Class
