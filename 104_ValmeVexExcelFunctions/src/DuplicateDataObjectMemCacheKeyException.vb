''' <summary>
''' Exception for a duplicate key found in a financial data object. It stores the object name, the
''' row number and the key's column names with their values, and builds its Message from them
''' through a resource string.
''' </summary>
Class DuplicateDataObjectMemCacheKeyException
    Inherits Exception


#Region "Constructor"

    Public Sub New(ByVal duplicateInFinancialDataObjectName As String, ByVal duplicateInRowNumber As Integer, ByVal duplicateInCombinationOfColumnNames() As String, ByVal duplicateValues() As String)
        mstrDuplicateInFinancialDataObjectName = duplicateInFinancialDataObjectName
        mintDuplicateInRowNumber = duplicateInRowNumber
        marrDuplicateInCombinationOfColumnNames = duplicateInCombinationOfColumnNames
        marrDuplicateValues = duplicateValues

    End Sub

#End Region

#Region "Overridden properties"
    Public Overrides ReadOnly Property Message() As String
        Get


            Dim strMsg As String = ""
            Dim strCols As String = ""

            ' Both arrays must be present and of equal length; otherwise the column details stay
            ' empty. For columns {"Co","Acct"} with values {"01","4000"}, strMsg becomes "Co :
            ' 01", a line break, then "Acct : 4000", and strCols becomes "Co,Acct".
            If marrDuplicateInCombinationOfColumnNames IsNot Nothing AndAlso marrDuplicateValues IsNot Nothing AndAlso marrDuplicateInCombinationOfColumnNames.Length = marrDuplicateValues.Length Then
                For i As Integer = 0 To marrDuplicateInCombinationOfColumnNames.Length - 1

                    If Not String.IsNullOrEmpty(strMsg) Then
                        strMsg = strMsg & vbCrLf
                        strCols = strCols & ","
                    End If

                    strMsg &= marrDuplicateInCombinationOfColumnNames(i) & " : " & marrDuplicateValues(i)
                    strCols &= marrDuplicateInCombinationOfColumnNames(i)
                Next
            End If


            Return StringResourceTable.GetStringByResourceID("ERR_DATA_DUPLICATE_DATAOBJECT", mintDuplicateInRowNumber, mstrDuplicateInFinancialDataObjectName, strMsg, strCols)

        End Get
    End Property

#End Region

#Region "Private variables"
    Private mstrDuplicateInFinancialDataObjectName As String
    Private mintDuplicateInRowNumber As Integer
    Private marrDuplicateInCombinationOfColumnNames() As String
    Private marrDuplicateValues() As String

#End Region

End Class
