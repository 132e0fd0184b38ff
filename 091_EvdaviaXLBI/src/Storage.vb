' Keeps string settings as rows on a worksheet inside gBIWorkbook, one row per record with a
' section, a generated ID, a key and ten value columns. The shared constructor runs before any
' member is used, creating the sheet if it is missing and caching it in gStorageSheet, which every
' method then reads and writes. AddSetting inserts or overwrites by section and key, UpdateSetting
' and DeleteSetting act on the ID that AddSetting generated, and the Get functions read rows back
' into StorageRec values. Every scan starts at row 1 and stops at the first row whose section cell
' is empty, so records must stay contiguous with a non-empty section.
Option Explicit On

Friend Class Storage

#Region " Private "
    Private Const STORAGESHEET As String = "BIStorage"
    ''' <summary>
    ''' Sentinel filter values meaning "do not filter on key" and "do not filter on ID"; a real key
    ''' or ID equal to one of these strings cannot be searched for.
    ''' </summary>
    Private Const IGNORE_KEY_FILTER As String = "IGNOREKEYFILTER"
    Private Const IGNORE_ID_FILTER As String = "IGNOREIDFILTER"
    ''' <summary>
    ''' Upper bound on rows scanned; the loops normally exit earlier at the first empty section
    ''' cell.
    ''' </summary>
    Private Const MAX_ROWS As Integer = 65000

    ''' <summary>
    ''' Column layout of each record row: section, ID and key in columns 1 to 3, then Value1 to
    ''' Value10 in columns 4 to 13.
    ''' </summary>
    Private Const COL_SECTION As Integer = 1
    Private Const COL_ID As Integer = 2
    Private Const COL_KEY As Integer = 3
    Private Const COL_V1 As Integer = 4
    Private Const COL_V2 As Integer = 5
    Private Const COL_V3 As Integer = 6
    Private Const COL_V4 As Integer = 7
    Private Const COL_V5 As Integer = 8
    Private Const COL_V6 As Integer = 9
    Private Const COL_V7 As Integer = 10
    Private Const COL_V8 As Integer = 11
    Private Const COL_V9 As Integer = 12
    Private Const COL_V10 As Integer = 13
#End Region

#Region " Public Interface "
    ''' <summary>
    ''' In-memory copy of one row, filled by GetSectionSettings; a default instance with unset
    ''' fields is what the single-record getters return when nothing matches.
    ''' </summary>
    Structure StorageRec
        Dim ID As String
        Dim Section As String
        Dim Key As String
        Dim Value1 As String
        Dim Value2 As String
        Dim Value3 As String
        Dim Value4 As String
        Dim Value5 As String
        Dim Value6 As String
        Dim Value7 As String
        Dim Value8 As String
        Dim Value9 As String
        Dim Value10 As String
    End Structure

#Region " Constructor "

    ''' <summary>
    ''' Runs once before the first use of any shared member, so the sheet exists and gStorageSheet
    ''' is set before any method touches cells.
    ''' </summary>
    Shared Sub New()
        Storage.CreateStorageSheetIfNotExists()
        gStorageSheet = gBIWorkbook.Worksheets(STORAGESHEET)
    End Sub

#End Region

#Region " Private Helper Functions "

    ''' <summary>
    ''' Creates the sheet only when absent, so existing data is kept, and hides it through
    ''' MakeSheetVeryHidden right after creation.
    ''' </summary>
    Private Shared Sub CreateStorageSheetIfNotExists()
        If Not DoesSheetExist(gBIWorkbook, STORAGESHEET, False) Then
            CreateNewSheet(gBIWorkbook, STORAGESHEET)
            MakeSheetVeryHidden(gBIWorkbook, STORAGESHEET)
        End If
    End Sub

#End Region

    Public Shared Sub DeleteSetting(ByVal ID As String)
        For row As Integer = 1 To MAX_ROWS
            ' An empty section cell ends the scan, so an ID below a gap is never found and an
            ' unknown ID does nothing; only the first row with a matching ID is removed.
            If gStorageSheet.Cells(row, COL_SECTION).Value = "" Then Exit Sub
            If gStorageSheet.cells(row, COL_ID).Value = ID Then
                RemoveRow(gBIWorkbook, STORAGESHEET, row)
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Overwrites all ten values of the record with this ID; values left out are written as empty
    ''' strings, so UpdateSetting(id, "a") clears Value2 through Value10. Section, key and ID stay
    ''' unchanged, and an unknown ID changes nothing.
    ''' </summary>
    Public Shared Sub UpdateSetting(ByVal ID As String, ByVal value1 As String, Optional ByVal value2 As String = "", _
                                    Optional ByVal value3 As String = "", Optional ByVal value4 As String = "", _
                                    Optional ByVal value5 As String = "", Optional ByVal value6 As String = "", _
                                    Optional ByVal value7 As String = "", Optional ByVal value8 As String = "", _
                                    Optional ByVal value9 As String = "", Optional ByVal value10 As String = "")
        For row As Integer = 1 To MAX_ROWS
            If gStorageSheet.cells(row, COL_SECTION).Value = "" Then Exit Sub
            If gStorageSheet.cells(row, COL_ID).Value = ID Then
                gStorageSheet.cells(row, COL_V1).Value = value1
                gStorageSheet.cells(row, COL_V2).Value = value2
                gStorageSheet.cells(row, COL_V3).Value = value3
                gStorageSheet.cells(row, COL_V4).Value = value4
                gStorageSheet.cells(row, COL_V5).Value = value5
                gStorageSheet.cells(row, COL_V6).Value = value6
                gStorageSheet.cells(row, COL_V7).Value = value7
                gStorageSheet.cells(row, COL_V8).Value = value8
                gStorageSheet.cells(row, COL_V9).Value = value9
                gStorageSheet.cells(row, COL_V10).Value = value10
                Exit Sub
            End If
        Next
    End Sub
    ''' <summary>
    ''' Upsert by section plus key: a matching row keeps its ID and has all ten values replaced,
    ''' otherwise a new row with a fresh GUID is written after the last record.
    ''' </summary>
    Public Shared Sub AddSetting(ByVal section As String, ByVal key As String, ByVal value1 As String, _
                                 Optional ByVal value2 As String = "", _
                                 Optional ByVal value3 As String = "", _
                                 Optional ByVal value4 As String = "", _
                                 Optional ByVal value5 As String = "", _
                                 Optional ByVal value6 As String = "", _
                                 Optional ByVal value7 As String = "", _
                                 Optional ByVal value8 As String = "", _
                                 Optional ByVal value9 As String = "", _
                                 Optional ByVal value10 As String = "")

        Dim changed As Boolean = False
        Dim row As Long

        ' search for an existing setting
        For row = 1 To MAX_ROWS
            ' Exit For leaves row pointing at the first empty row, which is where a new record is
            ' written below. If no empty row is met in 65000 rows, the loop ends with row = 65001
            ' and the new record goes there.
            If gStorageSheet.Cells(row, COL_SECTION).Value = "" Then Exit For
            If gStorageSheet.Cells(row, COL_SECTION).Value = section Then
                If gStorageSheet.Cells(row, COL_KEY).Value = key Then
                    gStorageSheet.Cells(row, COL_V1).Value = value1
                    gStorageSheet.Cells(row, COL_V2).Value = value2
                    gStorageSheet.Cells(row, COL_V3).Value = value3
                    gStorageSheet.Cells(row, COL_V4).Value = value4
                    gStorageSheet.Cells(row, COL_V5).Value = value5
                    gStorageSheet.Cells(row, COL_V6).Value = value6
                    gStorageSheet.Cells(row, COL_V7).Value = value7
                    gStorageSheet.Cells(row, COL_V8).Value = value8
                    gStorageSheet.Cells(row, COL_V9).Value = value9
                    gStorageSheet.Cells(row, COL_V10).Value = value10
                    changed = True
                    Exit For
                End If
            End If
        Next

        ' otherwise, add a new row
        If changed = False Then
            ' Section is the column every scan uses to find the end of the data, so a blank
            ' section here would hide this row and all rows after it.
            gStorageSheet.Cells(row, COL_SECTION).Value = section
            ' IDs are generated only here; callers read them back, for example through
            ' GetSettingByKey, before calling UpdateSetting, DeleteSetting or GetSettingByID.
            gStorageSheet.Cells(row, COL_ID).Value = System.Guid.NewGuid.ToString()
            gStorageSheet.Cells(row, COL_KEY).Value = key
            gStorageSheet.Cells(row, COL_V1).Value = value1
            gStorageSheet.Cells(row, COL_V2).Value = value2
            gStorageSheet.Cells(row, COL_V3).Value = value3
            gStorageSheet.Cells(row, COL_V4).Value = value4
            gStorageSheet.Cells(row, COL_V5).Value = value5
            gStorageSheet.Cells(row, COL_V6).Value = value6
            gStorageSheet.Cells(row, COL_V7).Value = value7
            gStorageSheet.Cells(row, COL_V8).Value = value8
            gStorageSheet.Cells(row, COL_V9).Value = value9
            gStorageSheet.Cells(row, COL_V10).Value = value10
        End If
    End Sub
    ''' <summary>
    ''' Passes the ID as the only real filter to GetSectionSettings and returns its first record, or
    ''' a default StorageRec when the section holds no such ID.
    ''' </summary>
    Public Shared Function GetSettingByID(ByVal section As String, ByVal ID As String) As StorageRec
        Dim list As List(Of StorageRec) = GetSectionSettings(section, IGNORE_KEY_FILTER, ID)
        Dim rec As New StorageRec
        If list.Count > 0 Then
            rec = list.Item(0)
        End If
        Return rec
    End Function
    ''' <summary>
    ''' Same as GetSettingByID but matches on key; AddSetting never writes a second row for a
    ''' section and key it already finds, so the first match is the one it maintains.
    ''' </summary>
    Public Shared Function GetSettingByKey(ByVal section As String, ByVal key As String) As StorageRec
        Dim list As List(Of StorageRec) = GetSectionSettings(section, key, IGNORE_ID_FILTER)
        Dim rec As New StorageRec
        If list.Count > 0 Then
            rec = list.Item(0)
        End If
        Return rec
    End Function
    ''' <summary>
    ''' With both filters left at their sentinels, every row of the section is returned in sheet
    ''' order; with either filter set, the scan stops after the first matching row, so the list
    ''' holds at most one record.
    ''' </summary>
    Public Shared Function GetSectionSettings(ByVal section As String, _
                                       Optional ByVal keyFilter As String = IGNORE_KEY_FILTER, _
                                       Optional ByVal idFilter As String = IGNORE_ID_FILTER) As List(Of StorageRec)
        Dim list As New List(Of StorageRec)
        For row As Integer = 1 To MAX_ROWS
            If gStorageSheet.Cells(row, COL_SECTION).Value = "" Then Exit For
            If gStorageSheet.Cells(row, COL_SECTION).Value = section Then
                Dim match As Boolean = False
                If keyFilter = IGNORE_KEY_FILTER And idFilter = IGNORE_ID_FILTER Then
                    match = True
                Else
                    ' Key is tested before ID; when both filters are given, a row matches if
                    ' either its key or its ID equals the filter, not only when both do.
                    If keyFilter <> IGNORE_KEY_FILTER And gStorageSheet.Cells(row, COL_KEY).Value = keyFilter Then
                        match = True
                    ElseIf idFilter <> IGNORE_ID_FILTER And gStorageSheet.Cells(row, COL_ID).Value = idFilter Then
                        match = True
                    End If
                End If

                If match Then
                    Dim storageRecord As New StorageRec
                    storageRecord.Section = CStr(gStorageSheet.Cells(row, COL_SECTION).Value)
                    storageRecord.ID = CStr(gStorageSheet.Cells(row, COL_ID).Value)
                    storageRecord.Key = CStr(gStorageSheet.Cells(row, COL_KEY).Value)
                    storageRecord.Value1 = CStr(gStorageSheet.Cells(row, COL_V1).Value)
                    storageRecord.Value2 = CStr(gStorageSheet.Cells(row, COL_V2).Value)
                    storageRecord.Value3 = CStr(gStorageSheet.Cells(row, COL_V3).Value)
                    storageRecord.Value4 = CStr(gStorageSheet.Cells(row, COL_V4).Value)
                    storageRecord.Value5 = CStr(gStorageSheet.Cells(row, COL_V5).Value)
                    storageRecord.Value6 = CStr(gStorageSheet.Cells(row, COL_V6).Value)
                    storageRecord.Value7 = CStr(gStorageSheet.Cells(row, COL_V7).Value)
                    storageRecord.Value8 = CStr(gStorageSheet.Cells(row, COL_V8).Value)
                    storageRecord.Value9 = CStr(gStorageSheet.Cells(row, COL_V9).Value)
                    storageRecord.Value10 = CStr(gStorageSheet.Cells(row, COL_V10).Value)
                    list.Add(storageRecord)

                    ' if we're looking for a specific key or id, then return just that record
                    If keyFilter <> IGNORE_KEY_FILTER Or idFilter <> IGNORE_ID_FILTER Then
                        Exit For
                    End If
                End If
            End If
        Next
        ' An unknown section or no matching row gives an empty list rather than Nothing, which the
        ' getters rely on when checking Count.
        Return list
    End Function


#End Region


End Class
