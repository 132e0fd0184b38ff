' Presents the root node of a browse tree over an ADO recordset. The current row of rstData
' supplies ID and Name, and BOF, EOF and NoData report the cursor state, so rstData must be open
' before any of them is read. Children lazily builds the child browser from ChildrenBrowseClassID
' and points it back at this node. UserAdd asks for a name and creates a group under this node.
' The public fields set the type name and key and flag which settings may be edited or shown.
Option Strict Off
Option Explicit On

Imports ADODB
Imports PLLIB
Imports System.Windows.Forms

Partial Public Class CXLentRoot
    Implements PLLIB.IBrowsable
    Implements PLLIB.IAddChildren
    Implements PLLIB.IEditable
    Implements PLLIB.IDisplay
    Implements PLLIB.ICustomMethods
    Implements PLLIB.IPasteInto
    Implements PLLIB.IMessageBoard
    Implements PLLIB.IPermissionCheck
    Implements PLLIB.ISnapChooseIcon
    Implements PLLIB.ISignalUI

    ''' <summary>
    ''' Row source for the browse properties; it is closed and released in Class_Terminate.
    ''' </summary>
    Private rstData As ADODB.Recordset
    Private moParent As PLLIB.IBrowsable
    Private moChildren As PLLIB.IBrowsable

    ''' <summary>
    ''' Only stored and returned through Level; nothing in this class reads it.
    ''' </summary>
    Private mlngExplorerLevel As Integer

    ''' <summary>
    ''' Declared as Object rather than the interface, so calls through these fields are late bound.
    ''' </summary>
    Private moMessageBoard As Object 'PLLIB.IMessageBoard
    Private moUI As Object 'ISignalUI

    Public RootTypeName As String
    Public RootTypeKey As String
    Public ChildrenBrowseClassID As String

    Public INIFile As String
    Public INIFileEdit As Boolean
    Public ProxyEdit As Boolean
    Public PastelConfigEdit As Boolean
    Public EvolutionConfigEdit As Boolean
    Public AboutSolutionConfigEdit As Boolean
    Public ShowAutoConnectServer As Boolean
    Public ShowAutoConnectCatalog As Boolean
    Public ShowAutoConnectUser As Boolean
    Public ShowAutoConnectPassword As Boolean

    Private Const M_RES_STRING_BACKUP_ADVICE As Integer = 101

    Private menumOutputMode As eOutputMode


    Private Sub Class_Initialize()
        ' Output defaults to Excel until changed.
        menumOutputMode = eOutputMode.eExcel

    End Sub

    Public Sub New()
        MyBase.New()
        ' New calls Class_Initialize so the default output mode is set on every construction.
        Class_Initialize()
    End Sub

    Private Sub Class_Terminate()
        ' Teardown must not raise, so any failure while closing is ignored.
        On Error Resume Next

        If Not rstData Is Nothing Then
            ' Close only an open recordset, because closing one that is already closed raises an
            ' error.
            If rstData.State = ADODB.ObjectStateEnum.adStateOpen Then
                rstData.Close()
            End If
        End If
        rstData = Nothing

    End Sub

    Public Function UserAdd() As Object Implements IAddChildren.UserAdd

        Dim vbuName As Object
        Dim iFolderID As Integer
        Dim oSourceClass As PLLIB.IAddChildren

        Dim oBrowsable As IBrowsable


        ' The create permission is checked before the user is prompted, so a denied user never
        ' sees the prompt.
        AssertPermissionCheck(New Object() {PLLIB.eSecuredActions.CanCreate}, -1)

        oBrowsable = Nothing

        ' Single-selection prompt for the new folder's name. The result is an array when the user
        ' enters a value and may be a non-array otherwise.
        vbuName = UserSelectMultiple(oBrowsable, False, modPLGUI.enumSelectMode.eSingle, GLL("PROMPT_NAME_FOR_OBJECT", GLL("OBJ_FOLDER", Nothing)), Nothing, Nothing, Nothing, 0, "", Nothing, "[Null]", "", modPLGUI.LookupButtonMode.eLookupCombo, -1, -1, "Name", False, False, Nothing, Nothing, False, -1, Nothing)
        ' Only the first element is kept, with surrounding spaces trimmed, so "  Sales " becomes
        ' "Sales". A non-array result becomes an empty string.
        If IsArray(vbuName) Then
            vbuName = Trim(vbuName(LBound(vbuName)))
        Else
            vbuName = ""
        End If

        ' A blank or all-space name makes UserAdd return False. Otherwise it returns the integer
        ' ID from CreateGroup, so callers must handle both result types.
        If Len(vbuName) > 0 Then
            oBrowsable = Me
            iFolderID = modIxsaNixAdmin.CreateGroup(oBrowsable, vbuName)
            UserAdd = iFolderID
        Else
            UserAdd = False
        End If

    End Function


    Public ReadOnly Property BOF() As Boolean Implements IBrowsable.BOF
        Get
            BOF = rstData.BOF
        End Get
    End Property

    Public ReadOnly Property Children() As PLLIB.IBrowsable Implements IBrowsable.Children
        Get
            ' The child browser is created once and reused on later calls.
            If moChildren Is Nothing Then
                moChildren = XNewObject(ChildrenBrowseClassID)
            End If
            ' Parent is reassigned on every access, so the child always points back to this root.
            moChildren.Parent = Me
            Children = moChildren
        End Get
    End Property

    Public ReadOnly Property DerivedField(ByVal Name As String) As Object Implements IBrowsable.Item
        Get

            ' Any name not listed leaves the result as Nothing. Matching is exact and
            ' case-sensitive, so the key must be spelled "PVSDBNAme".
            Select Case Name
                Case "PastelCompany"
                    DerivedField = PastelCompany
                Case "PVSDBNAme"
                    DerivedField = PVSDBName
                Case "UsePervasiveServer"
                    DerivedField = UsePervasiveServer
                Case "PervasiveServerName"
                    DerivedField = PervasiveServerName
                Case "PastelDDFDefault"
                    DerivedField = PastelDDFDefault
            End Select

        End Get
    End Property

    Public ReadOnly Property EOF() As Boolean Implements IBrowsable.EOF
        Get
            EOF = rstData.EOF
        End Get
    End Property

    Public ReadOnly Property ID() As Integer Implements IBrowsable.ID
        Get
            ID = rstData.Fields("ID").Value
        End Get
    End Property

    Public Property Level() As Integer Implements IBrowsable.Level
        Get
            Level = mlngExplorerLevel
        End Get
        Set(ByVal Value As Integer)
            mlngExplorerLevel = Value
        End Set
    End Property

    Public ReadOnly Property Name() As String Implements IBrowsable.Name
        Get
            Name = rstData.Fields("Name").Value
        End Get
    End Property

    Public ReadOnly Property NoData() As Boolean Implements IBrowsable.NoData
        Get
            ' True only when both flags are set, which for an open recordset means it has no rows.
            NoData = rstData.EOF And rstData.BOF
        End Get
    End Property

    Public Property Parent() As PLLIB.IBrowsable Implements IBrowsable.Parent
        Get
            Parent = moParent
        End Get
        Set(ByVal Value As PLLIB.IBrowsable)
            moParent = Value
        End Set
    End Property

    Public ReadOnly Property RawData() As ADOR.Recordset Implements IBrowsable.RawData
        Get
            'UPGRADE_WARNING: Couldn't resolve default property of object rstData. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            RawData = rstData
        End Get
    End Property

    Public ReadOnly Property TypeKEY() As String Implements IBrowsable.TypeKEY
        Get
            TypeKEY = RootTypeKey
        End Get
    End Property

    Public ReadOnly Property TypeName() As String Implements IBrowsable.TypeName
        Get
            TypeName = RootTypeName
        End Get
    End Property

    Public ReadOnly Property Description() As Object Implements PLLIB.IDescribable.Description
        Get
            ' Text comes from the "D_ROOT" label of the admin labels collection.
            Description = modIxsaNixAdmin.GLOB.AXLentAdmin.Labels("D_ROOT").Value
        End Get
    End Property


    ''' <summary>
    ''' Empty getter, so Explain returns Nothing, and so does Help below.
    ''' </summary>
    Public ReadOnly Property Explain() As Object Implements PLLIB.IDescribable.Explain
        Get

        End Get
    End Property

    Public ReadOnly Property Help() As Object Implements PLLIB.IDescribable.Help
        Get

        End Get
    End Property

    Public Event ProcessItemsEvent As ProcessItemsEventEventHandler

End Class
