' Select control that lets the user pick an ODBC data source name from a list. SelectData calls
' GetDSNList, which passes to DSNListMatching; that function allocates an ODBC environment, steps
' through SQLDataSources with SQL_FETCH_NEXT until a call fails, and collects matches into a
' two-dimensional array whose row 1 holds the entry index, row 2 the name and row 3 the
' description. The names fill a frmPicker list shown modally, and the first selected item becomes
' the text box value. If no array comes back, a message box reports that the list could not be
' read.
Imports Microsoft.VisualBasic.Compatibility
Public Class ucALSelectDSN
    Inherits ucInheritableSelectControl

   
#Region "API Declarations"
    ''' <summary>
    ''' Copies the next data source's name and description into the string buffers and returns their
    ''' lengths in pcbDSN and pcbDescription.
    ''' </summary>
    Private Declare Function SQLDataSources Lib "ODBC32.DLL" _
    (ByVal henv As Integer, ByVal fDirection As Short, _
    ByVal szDSN As String, ByVal cbDSNMax As Short, _
    ByRef pcbDSN As Short, _
    ByVal szDescription As String, ByVal cbDescriptionMax As Short, _
    ByRef pcbDescription As Short) As Short

    Private Const SQL_SUCCESS As Integer = 0
    Private Const SQL_FETCH_NEXT As Integer = 1


    Private Declare Function SQLAllocEnv Lib "ODBC32.DLL" _
    (ByRef env As Integer) As Short

    Private Declare Function SQLFreeEnv Lib "ODBC32.DLL" _
    (ByVal env As Integer) As Short

    Private Declare Function GetSystemDirectoryA Lib "kernel32" _
    (ByVal lpBuffer As String, ByVal nSize As Integer) As Integer

#End Region
#Region "Constructors"
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.
        Me.TextBox1.Width = Me.Button1.Right - Me.Button1.Width - 5
        ' Read-only so the value comes only from the picker.
        Me.TextBox1.ReadOnly = True
    End Sub
#End Region
#Region "Inherited Methods"
    Public Overrides Sub SelectData()
        Dim myDSNList As Object = GetDSNList()
        Dim count As Integer

        If IsArray(myDSNList) Then
            Dim myPickFromList As New Global.RALVORIX.frmPicker
            ' Counting starts at 1 because column 0 of the array is never filled.
            For count = 1 To UBound(myDSNList, 2)
                myPickFromList.ListView1.Items.Add(CStr(myDSNList(2, count)))
            Next
            ' Shown modally; the selected entry, if any, becomes the control's text.
            myPickFromList.ShowDialog()
            If myPickFromList.ListView1.SelectedItems.Count > 0 Then
                Me.TextBox1.Text = myPickFromList.ListView1.SelectedItems(0).Text
            End If
            myPickFromList.Dispose()
        Else
            MsgBox("Unable to read DSN list", MsgBoxStyle.Exclamation)
        End If
    End Sub
#End Region
#Region "Inherited ReadOnly Properties"
    Protected Overrides ReadOnly Property Selectable() As Boolean
        Get
            Return True
        End Get
    End Property
#End Region
    Public Sub TestMethod()
    End Sub
#Region "get DSN List"
    'Get a list of DSNList from ODBC32.DLL
    '*************************************************************
    Public Function GetDSNList(Optional ByRef Driver As String = "All")
        ' "All" returns every data source. Any other value keeps only entries whose description
        ' equals it, ignoring case.
        Return DSNListMatching(Driver)
    End Function
#End Region
#Region "Get DSNList matching a certain Type"
    Public Function DSNListMatching(Optional ByVal sDSNType As String = "All")
        Dim env As Integer
        Dim fDirection As Short
        Dim sDSN As String
        Dim iDSN As Short, len1 As Short
        Dim sDescription As String, iDescription As Short, len2 As Short
        ' Fixed 1024-character buffers match the maximum lengths passed to SQLDataSources.
        Dim nStr As New VB6.FixedLengthString(1024)
        Dim dStr As New VB6.FixedLengthString(1024)
        Dim aDSNList As Object

        Dim count As Integer

        Dim Source_name As String, Source_desc As String

        ' Driver type if user wants all we return everything
        sDSNType = UCase(sDSNType)


        'get the Open DataBase Connectivity environment
        'string and length of the string
        If SQLAllocEnv(env) <> -1 Then
            ' fDirection starts at 0, which equals SQL_SUCCESS, so the loop runs at least once. It
            ' then continues only while each fetch succeeds.
            Do While fDirection = SQL_SUCCESS
                'start searching for the DSN's
                fDirection = SQLDataSources(env, SQL_FETCH_NEXT, _
                nStr.Value, 1024, iDSN, dStr.Value, 1024, iDescription)
                'store the DSN in Source_name and its description
                'in Source_desc
                Source_name = nStr.Value.Substring(0, iDSN)
                ' The returned lengths trim the buffers down to the real name and description.
                Source_desc = dStr.Value.Substring(0, iDescription)

                'see if we get the DSN's we want
                If fDirection = SQL_SUCCESS AndAlso (sDSNType = UCase(Source_desc) Or sDSNType = "ALL") _
                    AndAlso Source_name > "" Then
                    ' The first match creates columns 0 to 1, and each later match adds one
                    ' column. ReDim Preserve can resize only the last dimension, so entries grow
                    ' along dimension 2. For example, three matches leave UBound(aDSNList, 2) at 3
                    ' with data in columns 1 to 3.
                    If Not IsArray(aDSNList) Then
                        ReDim aDSNList(3, 1)
                    Else
                        ReDim Preserve aDSNList(3, UBound(aDSNList, 2) + 1)
                    End If
                    DSNListMatching = DSNListMatching + 1
                    aDSNList(1, UBound(aDSNList, 2)) = UBound(aDSNList, 2)
                    aDSNList(2, UBound(aDSNList, 2)) = Source_name
                    aDSNList(3, UBound(aDSNList, 2)) = Source_desc
                End If
            Loop
            ' The environment is freed once the fetch loop ends.
            SQLFreeEnv(env)
        End If

        ' With no matches, the array was never created, so the result is an empty Object and
        ' IsArray in SelectData is False.
        DSNListMatching = aDSNList
    End Function
#End Region
#Region "utility Functions"
    ''' <summary>
    ''' Returns the upper bound of the given dimension, or lDefault when UBound raises an error, for
    ''' example when avValues is not an array.
    ''' </summary>
    Private Function zUUBound(ByRef avValues As Object, _
                      Optional ByRef lDimension As Integer = 1, Optional ByRef lDefault As Integer = 0) As Integer
        On Error GoTo E_JUMP
        zUUBound = UBound(avValues, lDimension)
        Exit Function
        'If it's an empty array...
E_JUMP:
        zUUBound = lDefault
    End Function
#End Region
End Class
