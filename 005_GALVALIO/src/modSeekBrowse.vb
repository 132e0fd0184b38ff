Option Explicit On

Imports Microsoft.VisualBasic

Friend Module modSeekBrowse

    Private Const EXPRESSION_PARENT_SQL As String = "SELECT container_id FROM [expression] WHERE id = <ID>"
    Private Const CONTAINER_PARENT_SQL As String = "SELECT connection_info_id FROM [container] WHERE id = <ID>"
    Private Const CONNECTION_REVERSER_SQL As String = "SELECT connection_type_id FROM [connection_info] WHERE id = <ID>"
    ''' <summary>
    ''' Numeric, so the builder takes it as an ID itself rather than running it as a query.
    ''' </summary>
    Private Const CONNECTION_TYPE_REVERSER_SQL As Integer = 1

    ''' <summary>
    ''' Builds a dotted ID path from the top of the chain down to the object. For expression 42 in
    ''' container 7, connection 3 of type 2, the result is "1.2.3.7.42". Unknown types return "".
    ''' </summary>
    Public Function GetSeekString(ByVal ObjectType As String, ByVal ID As String, ByRef DataConn As Object) As String
        Dim param As Object       'I define an objects array to pass to the function
        Dim strTempConvert As String = UCase(ObjectType)

        Select Case strTempConvert

            Case UCase("CXLentExpr")

                param = {ID, EXPRESSION_PARENT_SQL, CONTAINER_PARENT_SQL, CONNECTION_REVERSER_SQL, CONNECTION_TYPE_REVERSER_SQL}    'I build the array here
                GetSeekString = SeekStringBuild(param, DataConn)     'the function is called and passed the params array

            Case UCase("CXLentContainer")

                param = {ID, CONTAINER_PARENT_SQL, CONNECTION_REVERSER_SQL, CONNECTION_TYPE_REVERSER_SQL}    'I build the array here
                GetSeekString = SeekStringBuild(param, DataConn)     'the function is called and passed the params array

            Case UCase("CXLentCon")
                param = {ID, CONNECTION_REVERSER_SQL, CONNECTION_TYPE_REVERSER_SQL}    'I build the array here
                GetSeekString = SeekStringBuild(param, DataConn)     'the function is called and passed the params array

            Case UCase("CXLentConTyp")
                param = {ID, CONNECTION_TYPE_REVERSER_SQL}    'I build the array here
                GetSeekString = SeekStringBuild(param, DataConn)     'the function is called and passed the params array

            Case Else
                GetSeekString = ""

        End Select

    End Function

    Private Function SeekStringBuild(arrParams As Object, ByRef DataConn As Object)
        Dim iCount As Integer, iID As Integer, strReturn As String, strTemp As String
        With arrParams
            For iCount = LBound(arrParams) To UBound(arrParams)
                If IsNumeric(arrParams(iCount)) Then
                    iID = arrParams(iCount)
                Else
                    strTemp = arrParams(iCount)
                    ' Each query gets the ID found by the step before it, so array order fixes the
                    ' chain.
                    strTemp = Replace(strTemp, "<ID>", iID)
                    iID = DataConn.GetDataValue(strTemp)
                End If
                ' Prepending puts the last step first; the first element gets no dot.
                strReturn = iID & IIf(iCount = LBound(arrParams), "", ".") & strReturn
            Next
        End With
        SeekStringBuild = strReturn
    End Function
End Module
