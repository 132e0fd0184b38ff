''' <summary>
''' Range models a rectangular block of a worksheet. Its bounds are a pair of Cell, Row, Column or
''' Range objects, held as mobjRangeStart and mobjRangeEnd, and validated by MakeRange. It can be
''' built from an address string or from two extent objects. Address turns the bounds back into a
''' "$"-style string. Rows, Columns and Cells return new ranges over the same parent, tagged with a
''' RangeType, and Item and Count depend on that tag. Work that needs the owner, such as Name and
''' Worksheet, is handed to the parent object only when it is a Worksheet.
''' </summary>
Public Class Range
    Private mstrName As String
    Private mobjParent As Object
    Private mobjRangeStart As Object
    Private mobjRangeEnd As Object
    Private mlngRowIndex As Long?
    Private mlngColIndex As Long?
    ''' <summary>
    ''' Defaults to 0, which matches no enum member, unless a With initializer in Item, Rows,
    ''' Columns or Cells sets it, so ranges built straight from a constructor have no listed type.
    ''' </summary>
    Private mlngRangeType As RangeTypeEnum
    Public Enum RangeTypeEnum
        Normal = 1
        Rows = 2
        Columns = 3
        Cells = 4
        Row = 5
        Column = 6
        Cell = 7
    End Enum
    ''' <summary>
    ''' Parses an address of two parts split by ":". Exactly two "$" signs mean a whole-row or
    ''' whole-column address such as "$3:$7" or "$A:$C". Any other count, including none, is read as
    ''' two cell references.
    ''' </summary>
    Friend Sub New(parent As Object, rangeAddress As String)
        ' lets get cracking creating this
        If Len(rangeAddress) - Len(Replace(rangeAddress, "$", "")) = 2 Then
            Dim rangeTypeStart As String = Replace(Split(rangeAddress, ":")(0), "$", "")
            Dim rangeTypeEnd As String = Replace(Split(rangeAddress, ":")(1), "$", "")
            Dim rgStart As Object
            Dim rgEnd As Object
            ' Only the start part is tested, so "$3:$7" builds Row(3) and Row(7), and anything not
            ' numeric is read as a column name.
            If IsNumeric(rangeTypeStart) Then
                rgStart = New Row(CInt(rangeTypeStart))
                rgEnd = New Row(CInt(rangeTypeEnd))
                MakeRange(parent, rgStart, rgEnd)
                Exit Sub
            Else
                rgStart = New Column(CInt(GetIntFromColumnName(rangeTypeStart)))
                rgEnd = New Column(CInt(GetIntFromColumnName(rangeTypeEnd)))
                MakeRange(parent, rgStart, rgEnd)
                Exit Sub
            End If
        End If
        ' For "$B$2:$D$5" the start part becomes "B2". Its alphabetic part is taken, and removing
        ' that part from "B2" leaves "2" as the row text. CLng below throws if that text is not a
        ' number.
        Dim colAlpha1 As String = GetAlphaPart(Replace(Split(rangeAddress, ":")(0), "$", ""))
        Dim rowStart As String = Replace(Replace(Split(rangeAddress, ":")(0), "$", ""), colAlpha1, "")
        Dim colAlpha2 As String = GetAlphaPart(Replace(Split(rangeAddress, ":")(1), "$", ""))
        Dim rowEnd As String = Replace(Replace(Split(rangeAddress, ":")(1), "$", ""), colAlpha2, "")
        Dim start As New Cell(CLng(rowStart), GetIntFromColumnName(colAlpha1))
        Dim finish As New Cell(CLng(rowEnd), GetIntFromColumnName(colAlpha2))
        MakeRange(parent, start, finish)
    End Sub
    ''' <summary>
    ''' Every constructor routes through here, so these checks hold for each Range. Both ends must
    ''' be the same kind, and for Cell, Row and Column the start may not lie after the end on any
    ''' axis.
    ''' </summary>
    Private Sub MakeRange(parent As Object, rangeStart As Object, Optional rangeEnd As Object = Nothing)
        ' The And operators do not short-circuit, but every test is a plain TypeOf check. A
        ' missing rangeEnd (Nothing) fails every TypeOf, so it always reaches the throw.
        If Not (TypeOf rangeStart Is Cell And TypeOf rangeEnd Is Cell) And _
            Not (TypeOf rangeStart Is Column And TypeOf rangeEnd Is Column) And _
            Not (TypeOf rangeStart Is Row And TypeOf rangeEnd Is Row) And _
            Not (TypeOf rangeStart Is Range And TypeOf rangeEnd Is Range) _
            Then
            Throw New Exception("Range only supports Cell,Column,Row,Range objects for extent")
        End If
        ' check their dimensions are appropriate
        If TypeOf rangeStart Is Cell Then
            ' Rows and columns are checked separately, so Cell(5,1) to Cell(2,3) is rejected even
            ' though the column order is fine.
            If DirectCast(rangeStart, Cell).RowNumber > DirectCast(rangeEnd, Cell).RowNumber Then
                Throw New Exception("Invalid range extent")
            End If
            If DirectCast(rangeStart, Cell).ColumnNumber > DirectCast(rangeEnd, Cell).ColumnNumber Then
                Throw New Exception("Invalid range extent")
            End If
        End If
        If TypeOf rangeStart Is Column Then
            If DirectCast(rangeStart, Column).ColumnNr > DirectCast(rangeEnd, Column).ColumnNr Then
                Throw New Exception("Invalid range extent")
            End If
        End If
        If TypeOf rangeStart Is Row Then
            If DirectCast(rangeStart, Row).RowNr > DirectCast(rangeEnd, Row).RowNr Then
                Throw New Exception("Invalid range extent")
            End If
        End If
        ' Fields are assigned only after all checks pass, so a failed extent leaves the
        ' constructor throwing with nothing stored.
        mobjParent = parent
        mobjRangeStart = rangeStart
        mobjRangeEnd = rangeEnd
    End Sub
    Friend Sub New(parent As Object, rangeStart As Object, Optional rangeEnd As Object = Nothing)
        MakeRange(parent, rangeStart, rangeEnd)
    End Sub
    Public ReadOnly Property TypeOfRange As RangeTypeEnum
        Get
            Return mlngRangeType
        End Get
    End Property
    Protected Property RangeType As RangeTypeEnum
        Get
            Return mlngRangeType
        End Get
        Set(value As RangeTypeEnum)
            mlngRangeType = value
        End Set
    End Property
    ''' <summary>
    ''' The name is stored before the parent type is tested, so it is kept even when the setter then
    ''' throws. For a Worksheet parent the call is late-bound through Object.
    ''' </summary>
    Public WriteOnly Property Name As String
        Set(value As String)
            mstrName = value
            ' set the name of this range in the parent object
            If TypeOf mobjParent Is Workbook Then
                Throw New Exception("Can't set Name for Range on Workbook yet")
            ElseIf TypeOf mobjParent Is Worksheet Then
                mobjParent.SetRangeDotName(Me, value)
            Else
                Throw New Exception("Can't set Name for Range when Parent is " & mobjParent.ToString)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Rebuilds a "$"-style address from the bounds. For example, Row(3) to Row(7) gives "$3:$7",
    ''' and a cell range gives "$col$row:$col$row".
    ''' </summary>
    Public ReadOnly Property Address As String
        Get
            ' need to return this with the $ and : in the right places
            Dim ret As String = ""
            If TypeOf mobjRangeStart Is Cell Then
                ret = "$" & GetColumnNameFromInt(DirectCast(mobjRangeStart, Cell).ColumnNumber) & "$" & _
                                DirectCast(mobjRangeStart, Cell).RowNumber & ":$" & _
                                GetColumnNameFromInt(DirectCast(mobjRangeEnd, Cell).ColumnNumber) & "$" & _
                                DirectCast(mobjRangeEnd, Cell).RowNumber
            ElseIf TypeOf mobjRangeStart Is Column Then
                ret = "$" & GetColumnNameFromInt(DirectCast(mobjRangeStart, Column).ColumnNr) & ":$" & _
                      GetColumnNameFromInt(DirectCast(mobjRangeEnd, Column).ColumnNr)
            ElseIf TypeOf mobjRangeStart Is Row Then
                ret = "$" & DirectCast(mobjRangeStart, Row).RowNr & ":$" & _
                      DirectCast(mobjRangeEnd, Row).RowNr
            ElseIf TypeOf mobjRangeStart Is Range Then
                ' For nested ranges the start range's first half and the end range's second half
                ' are joined, so "$A$1:$B$2" and "$C$3:$D$4" give "$A$1:$D$4".
                Dim stAddr As String = mobjRangeStart.Address
                Dim enAddr As String = mobjRangeEnd.Address
                ret = Split(stAddr, ":")(0) & ":" & Split(enAddr, ":")(1)
            Else
                Throw New Exception("Address property not implemented to return address for objects of type : " &
                        TypeName(mobjRangeStart))
            End If
            Return ret
        End Get
    End Property
    ''' <summary>
    ''' The result depends on RangeType. On a Cells range, Item(2,3) gives a one-cell range from
    ''' Cell(2,3) to Cell(2,3). On Rows or Columns the single index picks that row or column, with
    ''' rowIndex used as the column number for Columns. Any other type returns Nothing.
    ''' </summary>
    Default Public ReadOnly Property Item(rowIndex As Object, Optional colIndex As Object = Nothing) As Range
        Get
            ' return a cell with these co-ordinates
            Dim rng As Range = Nothing
            If RangeType = RangeTypeEnum.Cells Then
                ' another one line of code
                If colIndex Is Nothing Then Throw New Exception("No column index specified for Cells")
                rng = New Range(mobjParent, New Cell(CLng(rowIndex), CLng(colIndex)), New Cell(CLng(rowIndex), CLng(colIndex))) With {.RangeType = RangeTypeEnum.Cell}
            End If
            If RangeType = RangeTypeEnum.Rows Then
                ' another one line of code
                If colIndex IsNot Nothing Then Throw New Exception("Too many arguments specified for Rows")
                rng = New Range(mobjParent, New Row(CInt(rowIndex)), New Row(CInt(rowIndex))) With {.RangeType = RangeTypeEnum.Row}
            End If
            If RangeType = RangeTypeEnum.Columns Then
                ' another one line of code
                If colIndex IsNot Nothing Then Throw New Exception("Too many arguments specified for Columns")
                rng = New Range(mobjParent, New Column(CInt(rowIndex)), New Column(CInt(rowIndex))) With {.RangeType = RangeTypeEnum.Column}
            End If
            Return rng
        End Get
    End Property
    ''' <summary>
    ''' Counts whole rows or columns inclusively, so Rows 3 to 7 gives 7 - 3 + 1 = 5. Any other
    ''' RangeType, including the untyped 0 value, throws.
    ''' </summary>
    Private Function GetRightCount() As Long
        Dim ret As Long
        If RangeType = RangeTypeEnum.Rows Then
            ret = DirectCast(mobjRangeEnd, Row).RowNr - DirectCast(mobjRangeStart, Row).RowNr + 1
        ElseIf RangeType = RangeTypeEnum.Columns Then
            ret = DirectCast(mobjRangeEnd, Column).ColumnNr - DirectCast(mobjRangeStart, Column).ColumnNr + 1
        Else
            Throw New Exception("Count property invalid on this type of range : " & RangeType.ToString)
        End If
        Return ret
    End Function
    Public ReadOnly Property Rows As Range
        Get
            ' return a range object from this one
            If Not TypeOf mobjRangeStart Is Cell Then Throw New Exception("Can't access Rows property on this type of Range : " & RangeType.ToString)
            ' The parent is this range's parent, so Worksheet and Name on the result use the
            ' same worksheet.
            Dim rng As New Range(mobjParent, New Row(DirectCast(mobjRangeStart, Cell).RowNumber), New Row(DirectCast(mobjRangeEnd, Cell).RowNumber)) With {.RangeType = RangeTypeEnum.Rows}
            Return rng
        End Get
    End Property
    Public ReadOnly Property Columns As Range
        Get
            ' return a range object from this one
            If Not TypeOf mobjRangeStart Is Cell Then Throw New Exception("Can't access Rows property on this type of Range : " & RangeType.ToString)
            ' As with Rows, the parent is this range's parent, and only cell-bounded ranges can be split
            ' this way.
            Dim rng As New Range(mobjParent, New Column(DirectCast(mobjRangeStart, Cell).ColumnNumber), New Column(DirectCast(mobjRangeEnd, Cell).ColumnNumber)) _
                    With {.RangeType = RangeTypeEnum.Columns}
            Return rng
        End Get
    End Property
    ''' <summary>
    ''' Keeps the same parent and extent objects and only changes the tag, so the result can be
    ''' indexed through Item with a row and a column.
    ''' </summary>
    Public ReadOnly Property Cells As Range
        Get
            ' convert this to a Cells object
            Return New Range(mobjParent, mobjRangeStart, mobjRangeEnd) With {.RangeType = RangeTypeEnum.Cells}
        End Get
    End Property
    Public ReadOnly Property Count As Long
        Get
            Return GetRightCount()
        End Get
    End Property
    Public Property Value As Object
        Get

        End Get
        Set(value As Object)

        End Set
    End Property
    ''' <summary>
    ''' The Worksheet is available only when the range was created with a Worksheet parent. Any
    ''' other parent throws, and a Nothing parent would fail on ToString.
    ''' </summary>
    Public ReadOnly Property Worksheet As Worksheet
        Get
            If TypeOf mobjParent Is Worksheet Then
                Return DirectCast(mobjParent, Worksheet)
            Else
                Throw New Exception("Can't return worksheet from range when parent is " & mobjParent.ToString & vbCrLf &
                        "Still to be implemented")
            End If
        End Get
    End Property
End Class

''' <summary>
''' Holds a single row number used as a range extent. The number is taken as an Integer and stored
''' as a Long, so MakeRange and Address compare and print it as a Long.
''' </summary>
Friend Class Row
    Private mlngRowNr As Long
    Friend Sub New(rowNr As Integer)
        mlngRowNr = rowNr
    End Sub
    Friend ReadOnly Property RowNr As Long
        Get
            Return mlngRowNr
        End Get
    End Property
End Class
