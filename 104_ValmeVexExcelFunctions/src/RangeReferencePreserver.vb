' Rewrites an adjusted Excel range's A1 address so that each part carries the same $ anchoring as
' the matching part of an original address string. PreserveAnchoring splits the original on colons
' and classifies each part with DetermineAnchoring, which uses four regular expressions. It then
' asks the adjusted range for its address with the matching absolute-row and absolute-column
' flags. The first part takes the adjusted range's first cell. Later parts take its second cell,
' or its first when the adjusted range is a single cell.
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop


Public Class RangeReferencePreserver
    ''' <summary>
    ''' Each pattern needs letters at the start followed by digits, and the four are mutually
    ''' exclusive by where the $ signs sit. A whole-column or whole-row part such as $A or 1
    ''' therefore matches none of them and is treated as unanchored.
    ''' </summary>
    Private Shared _columnAndRow As Regex = New Regex("(^[$][\p{L}]+)([$]\d+)")
    Private Shared _columnOnly As Regex = New Regex("(^[$][\p{L}]+)(\d+)")
    Private Shared _rowOnly As Regex = New Regex("(^[\p{L}]+)([$]\d+)")
    Private Shared _noAnchoring As Regex = New Regex("(^[\p{L}]+)(\d+)")

    
    Public Shared Function PreserveAnchoring(originalRangeAddress As String, adjustedRange As Excel.Range) As String
        Dim returnString As String = String.Empty
        Dim isFirstLoopThrough As Boolean = True

        For Each address In originalRangeAddress.Split(":"c)
            If isFirstLoopThrough Then
                ' Range.Address takes the row-absolute flag first and the column-absolute flag
                ' second, so ColumnOnly passes (False, True) to get a form like $C5. For example,
                ' an original of $A$1:B2 with an adjusted range of C5:D9 gives $C$5:D9.
                Select Case DetermineAnchoring(address)
                    Case AnchorType.ColumnAndRow
                        returnString += adjustedRange.Address(True, True, Excel.XlReferenceStyle.xlA1).Split(":"c)(0)
                    Case AnchorType.ColumnOnly
                        returnString += adjustedRange.Address(False, True, Excel.XlReferenceStyle.xlA1).Split(":"c)(0)
                    Case AnchorType.RowOnly
                        returnString += adjustedRange.Address(True, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(0)
                    Case AnchorType.None
                        returnString += adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(0)
                    Case Else
                        returnString += adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(0)
                End Select
                isFirstLoopThrough = False
            Else
                returnString += ":"
                Select Case DetermineAnchoring(address)
                    Case AnchorType.ColumnAndRow
                        ' A single-cell adjusted range has no colon in its address, so Split
                        ' returns one element and the first cell is reused. For an original of
                        ' $A$1:$A$1 and an adjusted range of C5, the result is $C$5:$C$5.
                        returnString += If(adjustedRange.Address(True, True, Excel.XlReferenceStyle.xlA1).Split(":"c).Count = 2, _
                            adjustedRange.Address(True, True, Excel.XlReferenceStyle.xlA1).Split(":"c)(1), _
                            adjustedRange.Address(True, True, Excel.XlReferenceStyle.xlA1).Split(":"c)(0))
                    Case AnchorType.ColumnOnly
                        returnString += If(adjustedRange.Address(False, True, Excel.XlReferenceStyle.xlA1).Split(":"c).Count = 2, _
                            adjustedRange.Address(False, True, Excel.XlReferenceStyle.xlA1).Split(":"c)(1), _
                            adjustedRange.Address(False, True, Excel.XlReferenceStyle.xlA1).Split(":"c)(0))
                    Case AnchorType.RowOnly
                        returnString += If(adjustedRange.Address(True, False, Excel.XlReferenceStyle.xlA1).Split(":"c).Count = 2, _
                            adjustedRange.Address(True, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(1), _
                            adjustedRange.Address(True, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(0))
                    Case AnchorType.None
                        returnString += If(adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c).Count = 2, _
                            adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(1), _
                            adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(0))
                    Case Else
                        returnString += If(adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c).Count = 2, _
                            adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(1), _
                            adjustedRange.Address(False, False, Excel.XlReferenceStyle.xlA1).Split(":"c)(0))
                End Select
            End If
        Next
        Return returnString
    End Function

    ''' <summary>
    ''' Returns None when no pattern matches, so unrecognised parts fall back to a fully relative
    ''' address.
    ''' </summary>
    Private Shared Function DetermineAnchoring(rangeAddress As String) As AnchorType
        Dim anchorType As AnchorType = AnchorType.None
        If RangeReferencePreserver.GetRegexMatch(RangeReferencePreserver._columnAndRow, rangeAddress).Success Then
            anchorType = AnchorType.ColumnAndRow
        ElseIf RangeReferencePreserver.GetRegexMatch(RangeReferencePreserver._columnOnly, rangeAddress).Success Then
            anchorType = AnchorType.ColumnOnly
        ElseIf RangeReferencePreserver.GetRegexMatch(RangeReferencePreserver._rowOnly, rangeAddress).Success Then
            anchorType = AnchorType.RowOnly
        ElseIf RangeReferencePreserver.GetRegexMatch(RangeReferencePreserver._noAnchoring, rangeAddress).Success Then
            anchorType = AnchorType.None
        End If
        Return anchorType
    End Function

    Private Shared Function GetRegexMatch(regex As Regex, stringToCheck As String) As Match
        Return regex.Match(stringToCheck)
    End Function
End Class
