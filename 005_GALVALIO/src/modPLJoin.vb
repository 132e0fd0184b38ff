' Holds shared module state and turns a persisted join model into table lists and SQL join
' conditions. In that model, rows are separated by CRLF and fields by a fixed delimiter. The
' module constructor calls Main before any member is first used, so GLOB exists before callers
' reach it. GetJoinTables and GetRelations split the same row and field format and read fields
' through the IX_ positions, so a layout change means changing those constants. GetRelations uses
' a numeric SQL standard id to choose between a plain operator form and a placeholder template
' form for each condition.
Option Explicit On

Friend Module modPLJoin

    Public GLOB As CGlobals
    Public Const CONTROL_GAP As Integer = 50

    Public GData As CData
    Public GSesh

    'flags if the user wants inverted commas
    Public gblnUSeInvertedCommas As Boolean
    Public gblnPastelLowVer As Boolean
    Public gblnPastelHighVer As Boolean

    ''' <summary>
    ''' Split on a string delimiter matches the whole five-character sequence, so a single colon
    ''' inside a table or field name does not break a row.
    ''' </summary>
    Public Const PERSIST_FIELD_DELIMITER As String = ":<:>:"
    Public Const PERSIST_ROW_DELIMITER As String = vbCrLf
    ''' <summary>
    ''' These are zero-based positions within one split row, and position 0 is never read here.
    ''' GetRelations needs at least eight fields per row, and GetJoinTables needs at least four.
    ''' </summary>
    Public Const IX_LEFTTABLE As Short = 1
    Public Const IX_LEFTFIELD As Short = 2
    Public Const IX_RIGHTTABLE As Short = 3
    Public Const IX_RIGHTFIELD As Short = 4
    Public Const IX_LEFT As Short = 5
    Public Const IX_TOP As Short = 6
    Public Const IX_JOINTYPE As Short = 7


    Public Enum eContainerTypes
        eTable
        eJoin
        eView
        eERModel
        eStoredProc
        eSQLQuery
    End Enum

    ''' <summary>
    ''' Runs Main once, before any member of this module is first used, as the DLL's start did.
    ''' </summary>
    Sub New()
        ' As a module constructor this runs once, so GLOB is created without callers having to
        ' call Main first.
        Main()
    End Sub

    Public Sub Main()

        '---------------------------------------------
        '   Create the globals class
        '----------------------------------------------
        GLOB = New CGlobals

        gstrSystemName = "Evdavia"

    End Sub

    '=============================================
    '
    ' THIS DECIDES IF TO RUN GALVALIO AS A STANDALONE
    ' OR A BI CORE-DRIVEN APPLICATION.
    '
    Public Function IsBICore() As Boolean
        ' Always returns False, so any caller that branches on it takes the standalone path.
        IsBICore = False
    End Function

    ''' <summary>
    ''' Collects the left and right table names of every row, two entries per row, then removes
    ''' duplicates. For example, rows joining A to B and A to C give A, B, A, C before
    ''' de-duplication. An empty string or a trailing CRLF produces a row with one field, and
    ''' reading field 1 of that row raises an index error.
    ''' </summary>
    Public Function GetJoinTables(ModelString As String)
        Dim i As Integer
        Dim arrTemp() As String
        Dim arrJoinTables
        Dim strLT As String, strRT As String
        Dim iCount As Integer
        Dim arrRows() As String = Split(ModelString, PERSIST_ROW_DELIMITER)
        For i = 0 To UBound(arrRows)
            arrTemp = Split(arrRows(i), PERSIST_FIELD_DELIMITER)

            strLT = arrTemp(IX_LEFTTABLE)
            strRT = arrTemp(IX_RIGHTTABLE)

            If i = 0 Then
                ' The array starts with two slots and grows by two for each later row, so after n
                ' rows UBound is 2n-1 and iCount always points at the next free slot.
                ReDim arrJoinTables(1)
                iCount = 0
            Else
                ReDim Preserve arrJoinTables(UBound(arrJoinTables) + 2)
            End If

            arrJoinTables(iCount) = strLT
            arrJoinTables(iCount + 1) = strRT
            iCount = iCount + 2

        Next
        ' Duplicates are removed by DistinctArray before the result is returned.
        arrJoinTables = DistinctArray(arrJoinTables)

        GetJoinTables = arrJoinTables
    End Function

    ''' <summary>
    ''' Returns one entry per model row. When ReturnArray is True, each entry is that row's raw
    ''' split fields, taken before SQLWrap is applied. Otherwise, each entry is a join condition
    ''' string whose form depends on SQLStandardID.
    ''' </summary>
    Public Function GetRelations(ModelString As String, SQLStandardID As Integer, Optional ByRef GraphicalProps As Object = Nothing, Optional ByRef ReturnArray As Boolean = False) As Object
        Dim arrTemp() As String
        Dim strLT As String, strLF As String, strRT As String, strRF As String, lngTop As Integer
        Dim lngLeft As Integer, eJoinType As CJoin.eJoinType, strOper As String, i As Integer
        Dim arrJoins() As Object
        Dim strInnerOpp As String = ""
        Dim arrRows() As String = Split(ModelString, PERSIST_ROW_DELIMITER)

        ReDim arrJoins(UBound(arrRows))
        For i = 0 To UBound(arrRows)
            arrTemp = Split(arrRows(i), PERSIST_FIELD_DELIMITER)

            strLT = arrTemp(LBound(arrTemp) + IX_LEFTTABLE)
            strLF = arrTemp(LBound(arrTemp) + IX_LEFTFIELD)
            strRT = arrTemp(LBound(arrTemp) + IX_RIGHTTABLE)
            strRF = arrTemp(LBound(arrTemp) + IX_RIGHTFIELD)
            ' These fields arrive as text and are converted implicitly to Integer and to the join
            ' enum, so non-numeric text raises a conversion error.
            lngLeft = arrTemp(LBound(arrTemp) + IX_LEFT)
            lngTop = arrTemp(LBound(arrTemp) + IX_TOP)
            eJoinType = arrTemp(LBound(arrTemp) + IX_JOINTYPE)

            strLT = modShema.SQLWrap(strLT, SQLStandardID)
            strLF = modShema.SQLWrap(strLF, SQLStandardID)
            strRT = modShema.SQLWrap(strRT, SQLStandardID)
            strRF = modShema.SQLWrap(strRF, SQLStandardID)

            ' strInnerOpp is given this template only for ids 4, 5, 7 and 8. Each branch below
            ' fills the outer and inner markers for its id, and the table markers are filled after
            ' the branches.
            If SQLStandardID = 4 Or SQLStandardID = 5 Or SQLStandardID = 7 Or SQLStandardID = 8 Then
                strInnerOpp = "<<OUTEROPPRE>><<LEFT_TABLE>><<INNEROPPRE>> = <<INNEROPPOST>><<RIGHT_TABLE>><<OUTEROPPOST>>"
            End If

            'get the appropriate operator
            If SQLStandardID = 1 Then
                ' If no pair matches, for example for a cross join, Switch returns Nothing and the
                ' condition is built with an empty operator.
                strOper = Switch(eJoinType = CJoin.eJoinType.eInner, "=", eJoinType = CJoin.eJoinType.eFullOuter, "*=*", eJoinType = CJoin.eJoinType.eOuter, "*=")
            ElseIf SQLStandardID = 0 Then
                strOper = "="
            ElseIf SQLStandardID = 2 Then
                strOper = "="
            ElseIf SQLStandardID = 3 Then
                strOper = "="
            ElseIf SQLStandardID = 4 Then
                If eJoinType = CJoin.eJoinType.eCross Then
                ElseIf eJoinType = CJoin.eJoinType.eFullOuter Then
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", "")
                    ' Traced through the template, a full outer join gives "LT.LF (+) = RT.RF
                    ' (+)".
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", " (+)")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", " (+)")
                ElseIf eJoinType = CJoin.eJoinType.eInner Then
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", "")
                ElseIf eJoinType = CJoin.eJoinType.eOuter Then
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", "")
                    ' A one-sided outer join gives "LT.LF = RT.RF (+)", with the marker on the
                    ' right side only.
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", " (+)")
                End If
            ElseIf SQLStandardID = 5 Then
                If eJoinType = CJoin.eJoinType.eCross Then
                ElseIf eJoinType = CJoin.eJoinType.eFullOuter Then
                    ' After the table markers are filled and Trim is applied, a full outer join
                    ' gives "+ LT.LF =  + RT.RF".
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", " + ")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", " + ")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", "")
                ElseIf eJoinType = CJoin.eJoinType.eInner Then
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", "")
                ElseIf eJoinType = CJoin.eJoinType.eOuter Then
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", " + ")
                End If
            ElseIf SQLStandardID = 6 Then
                strOper = Switch(eJoinType = CJoin.eJoinType.eInner, "=", eJoinType = CJoin.eJoinType.eFullOuter, "*=*", eJoinType = CJoin.eJoinType.eOuter, "*=")
            ElseIf SQLStandardID = 7 Then
                If eJoinType = CJoin.eJoinType.eCross Then
                ElseIf eJoinType = CJoin.eJoinType.eFullOuter Then
                    ' Here the markers carry their own surrounding spaces, and the later Trim
                    ' removes the spaces left at either end.
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", " (+) ")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", " (+) ")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", "")
                ElseIf eJoinType = CJoin.eJoinType.eInner Then
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", "")
                ElseIf eJoinType = CJoin.eJoinType.eOuter Then
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPRE>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<INNEROPPOST>>", "")
                    strInnerOpp = Replace(strInnerOpp, "<<OUTEROPPOST>>", " (+) ")
                End If
            ElseIf SQLStandardID = 8 Then
                strOper = "="
            End If

            ' The table and field pairs are substituted only after SQLWrap, so the template form
            ' receives the wrapped names.
            strInnerOpp = Replace(strInnerOpp, "<<LEFT_TABLE>>", strLT & "." & strLF)
            strInnerOpp = Replace(strInnerOpp, "<<RIGHT_TABLE>>", strRT & "." & strRF)
            strInnerOpp = Trim(strInnerOpp)

            If ReturnArray Then
                arrJoins(i) = arrTemp
            Else
                ' Only ids 4, 5 and 7 return the template text. Id 8 also fills the template but
                ' returns the operator form built with "=".
                If IsIn(New Object() {4, 5, 7}, SQLStandardID) Then
                    arrJoins(i) = strInnerOpp
                Else
                    ' For id 1 with an outer join, this builds "LT.LF *= RT.RF".
                    arrJoins(i) = strLT & "." & strLF & " " & strOper & " " & strRT & "." & strRF
                End If
            End If
        Next

        GetRelations = arrJoins
    End Function

    ''' <summary>
    ''' Returns True only if evaluating and printing 1 / 0 sets Err. On Error Resume Next lets
    ''' execution reach the Err.Number check instead of raising.
    ''' </summary>
    Public Function RunningInIDE() As Boolean
        On Error Resume Next
        RunningInIDE = False
        Err.Clear()
        System.Diagnostics.Debug.Print(1 / 0)
        If Err.Number <> 0 Then RunningInIDE = True
    End Function
End Module
