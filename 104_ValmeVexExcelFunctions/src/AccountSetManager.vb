' Keeps an in-memory list of GL account sets that mirrors the XML-serialized *.set files in an
' AccountSets folder under the workbook's metadata path. The constructor works out that folder and
' loads every file in it. SaveAccountSet and DeleteAccountSet change the file first and then the
' list, and RefreshAccountSets reloads the list from disk. Lookups match names without regard to
' case, and a set's file name is its AccountSetName followed by .set.
Imports System
Imports System.Collections.Generic
Imports System.Xml.Serialization
Imports System.IO


Class AccountSetManager
    Private mstrAccountSetFilesPath As String
    Private mlstAccountSets As List(Of GLAccountSet)
    Private mobjExcelWB As Object
    Private mobjBIWorkbookInfo As BIWorkbookInfo

    Public Sub New(ByVal excelWorkbook As Object)
        mlstAccountSets = New List(Of GLAccountSet)()

        mobjExcelWB = excelWorkbook
        ' Must be assigned before GetAccountSetsPath runs on the next line, because that method
        ' reads the folder from this object rather than from its workbook argument.
        mobjBIWorkbookInfo = New BIWorkbookInfo(excelWorkbook)
        mstrAccountSetFilesPath = GetAccountSetsPath(mobjExcelWB)
        Call LoadAccountSets()
    End Sub

    Private Sub CreateAccountSetPathIfNotExists()
        If Not System.IO.Directory.Exists(mstrAccountSetFilesPath) Then
            System.IO.Directory.CreateDirectory(mstrAccountSetFilesPath)
        End If
    End Sub

    Private Sub LoadAccountSets()
        ' Creating the folder first means GetFiles below returns an empty array on a first run
        ' instead of failing on a missing directory.
        Call CreateAccountSetPathIfNotExists()

        Dim arrFiles() As String = Directory.GetFiles(mstrAccountSetFilesPath, "*.set")

        ' The same list object is cleared and refilled, so any reference already obtained from
        ' AccountSets sees the reloaded contents.
        mlstAccountSets.Clear()
        For Each strFile As String In arrFiles
            mlstAccountSets.Add(GetAccountSetFromFile(strFile))
        Next
    End Sub

    Private Function GetAccountSetFromFile(ByVal file As String) As GLAccountSet
        Dim accsetserializer As New XmlSerializer(GetType(GLAccountSet))
        Dim strSerializedAccSet As String = System.IO.File.ReadAllText(file)
        Return CType(accsetserializer.Deserialize(New System.IO.StringReader(strSerializedAccSet)), GLAccountSet)
    End Function

    Private Sub SaveAccountSetToFile(ByVal accset As GLAccountSet, ByVal file As String)
        Dim accsetserializer As New XmlSerializer(GetType(GLAccountSet))
        Dim stringWriter As New System.IO.StringWriter()
        Dim strSerializedAccSet As String = ""
        accsetserializer.Serialize(stringWriter, accset)
        strSerializedAccSet = stringWriter.ToString()
        System.IO.File.WriteAllText(file, strSerializedAccSet)
    End Sub

    Private Function GetAccountSetFullFilePath(ByVal accset As GLAccountSet)
        Return IOUtilities.WrapPath(GetAccountSetsPath(mobjExcelWB)) & accset.AccountSetName & ".set"
    End Function

    ''' <summary>
    ''' Returns the live list, not a copy, so changes made through it never reach the files on disk.
    ''' </summary>
    Public ReadOnly Property AccountSets() As List(Of GLAccountSet)
        Get
            Return mlstAccountSets
        End Get
    End Property

    Public Function GetAccountSet(ByVal accountSetName As String) As GLAccountSet
        Dim accset As GLAccountSet = Nothing

        For Each gls As GLAccountSet In AccountSets
            If String.Compare(gls.AccountSetName, accountSetName, True) = 0 Then
                accset = gls
                Exit For
            End If
        Next

        If accset Is Nothing Then
            Throw New Exception(StringResourceTable.GetStringByResourceID("ERR_ACCOUNT_SET_DOESNT_EXIST", accountSetName))
        End If

        Return accset
    End Function

    Private Function DoesAccountSetExistOnFile(ByVal accountSetName As String) As Boolean
        For Each gls As GLAccountSet In AccountSets
            If String.Compare(gls.AccountSetName, accountSetName, True) = 0 Then
                Return System.IO.File.Exists(GetAccountSetFullFilePath(gls))
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' True only when a set with this name is in the in-memory list and its file also exists.
    ''' </summary>
    Public Function DoesAccountSetExist(ByVal accountSetName As String) As Boolean
        Dim bExists As Boolean = False

        For Each gls As GLAccountSet In AccountSets
            If String.Compare(gls.AccountSetName, accountSetName, True) = 0 Then
                bExists = DoesAccountSetExistOnFile(accountSetName)
            End If
        Next

        Return bExists
    End Function

    Public Sub SaveAccountSet(ByVal accountSet As GLAccountSet)
        SaveAccountSetToFile(accountSet, GetAccountSetFullFilePath(accountSet))
        ' The file was just written, so this check in effect tests whether the list already holds
        ' a set with this name. If it does, that entry is replaced at the same position; otherwise
        ' the new set is appended.
        If DoesAccountSetExist(accountSet.AccountSetName) Then
            Dim accset = GetAccountSet(accountSet.AccountSetName)
            mlstAccountSets(mlstAccountSets.IndexOf(accset)) = accountSet
        Else
            mlstAccountSets.Add(accountSet)
        End If
    End Sub

    Public Sub DeleteAccountSet(ByVal accountSet As GLAccountSet)
        System.IO.File.Delete(GetAccountSetFullFilePath(accountSet))
        ' Throws through GetAccountSet if no set with this name is in the list, after the file
        ' delete has already run.
        Dim accset = GetAccountSet(accountSet.AccountSetName)
        mlstAccountSets.Remove(accset)
    End Sub

    Public Sub RefreshAccountSets()
        Call LoadAccountSets()
    End Sub

    ''' <summary>
    ''' The workbook argument is not used; the path comes from the BIWorkbookInfo built in the
    ''' constructor.
    ''' </summary>
    Public Function GetAccountSetsPath(ByVal workbook As Object) As String
        Return IOUtilities.WrapPath(mobjBIWorkbookInfo.MetaDataPath) & "AccountSets\"
    End Function

End Class
