Imports ADODB

Friend Module modCommonExtensionsII
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsInCollection(ByRef Data As Microsoft.VisualBasic.Collection, Value As Object) As Boolean
        If Data Is Nothing Then Return False

        Return Data.Contains(Value)

    End Function
    Public Function IsInObjectCollection(ByRef Data As Microsoft.VisualBasic.Collection, Value As Object) As Boolean
        On Error Resume Next

        Dim v As Object = Data.Item(Value)
        ' The lookup raises an error for a missing key, so a zero error number means the key
        ' exists.
        IsInObjectCollection = Err.Number = 0
        ' Cleared so the caller never sees the lookup error.
        Err.Clear()

    End Function
    <System.Runtime.CompilerServices.Extension()>
    Public Function IsInFieldsCollection(ByRef Data As Object, Value As Object) As Boolean
        On Error Resume Next

        Dim v As Object = Data.Fields(Value)
        ' Same check as above: Data must expose a Fields member, and a zero error number means the
        ' field exists.
        IsInFieldsCollection = Err.Number = 0
        Err.Clear()

    End Function
    Public Function IsInCollectionII(ByRef Data As Object, Value As Object) As Boolean

        'Tal como en IsInCollection pero para otros objetos (Por ejemplo Fields)
        On Error Resume Next

        Dim v As Object

        ' An empty collection returns False before any item is read.
        If Data.Count = 0 Then Return False
        If IsReference(Value) AndAlso Not TypeOf Value Is String Then
            Dim Exist As Boolean

            Exist = False
            ' Items are read from 1 and matched on their Key.
            For i As Integer = 1 To Data.Count
                If Data(i).Key = Value Then
                    Exist = True
                    Exit For

                End If
            Next i

            IsInCollectionII = Exist

        ElseIf TypeOf Data Is Fields Then
            v = Data.Item(Value).Name
            IsInCollectionII = Err.Number = 0
        Else
            v = Data.Item(Value).Index
            IsInCollectionII = Err.Number = 0
        End If

        Err.Clear()

    End Function
    Public Function RecordsetFieldNamesToRecordset(ByRef Data As Recordset) As Recordset

        'Convierte un recordset que tenga por valores los nombres de los campos en otro recordset horizontal:
        '                           a
        'El recordset                b   se convierte en:    a,b
        '                           c

        'Crear nuevo recordset
        Dim Rec As New Recordset
        Dim Fld As Field
        Dim i As Integer, j As Integer
        Dim FName() As Object

        ' Sized Count + 1 because slots are used from 1; slot 0 stays empty.
        ReDim FName(Data.Fields.Count)

        'Tomar los nombres de los campos.
        i = 1
        For Each Fld In Data.Fields

            'Guardar el nombre del campo que va a serlo ahora del recordset
            j = 1
            FName(i) = Fld.Name

            ' A repeated name gets a number appended from 2 upward, so fields a, a become a and
            ' a2.
            While IsInCollectionII(Rec.Fields, FName(i))
                j = j + 1
                'Cambiar el nombre del Rec.Fields para que no existe
                FName(i) = Fld.Name & j
            End While

            'Crear el nuevo campo
            Rec.Fields.Append(FName(i), ADODB.DataTypeEnum.adVarChar, 100)
            i = i + 1

        Next

        'Obrir recordset
        Rec.Open()

        'Afegir el nou reg
        Rec.AddNew()

        ' Walks the fields in the same order as the first loop so FName(i) still matches.
        i = 1
        For Each Fld In Data.Fields

            'Ficar valor al recordset.
            Rec.Fields.Item(FName(i)).Value = FName(i)
            i = i + 1

        Next

        'Vale y actualizamos el recordset
        Rec.Update()


        RecordsetFieldNamesToRecordset = Rec

        Rec = Nothing
    End Function
    Public Function RecordsetVerticalToRecordsetHorizontal(ByRef Data As Recordset) As Recordset
        'Convierte un recordset con varios regs y seis campos en otro recordset con seis campos y un solo reg

        'Crear nuevo recordset
        Dim Rec As New Recordset
        Dim Item As Integer, vName As String, vItem As String
        Dim vFields As Object

        While Not Data.EOF

            'Obtener el valor del item
            vItem = Data.Fields(0).Value
            Item = 1
            vName = vItem

            ' Names come from the first column of each row; repeats are matched case-insensitively
            ' and get "_2", "_3", so rows x, X, x become fields x, X_2, x_3.
            Do While modCommonExtensions.IsIn(vFields, UCase(vName))
                Item = Item + 1
                vName = vItem & "_" & CStr(Item)
            Loop
            vItem = vName

            If IsArray(vFields) Then
                ReDim Preserve vFields(UBound(vFields) + 1)
            Else
                ReDim vFields(1)
            End If
            vFields(UBound(vFields)) = UCase(vItem)

            'Crearemos los campos según los items del recordset
            Rec.Fields.Append(vItem, ADODB.DataTypeEnum.adVarChar, 100)

            'Mover al siguiente reg
            Data.MoveNext()

        End While

        'Obrir recordset
        Rec.Open()

        'Eliminar el array de objetos
        Erase vFields

        'Grabamos los valores
        Data.MoveFirst()
        ' The result always holds a single row, with each value equal to its field name.
        Rec.AddNew()

        ' vFields was erased, so this pass rebuilds the same names in the same order and each
        ' value lands in the field created for it.
        While Not Data.EOF

            'Obtener el valor del item
            vItem = Data.Fields(0).Value
            Item = 1
            vName = vItem

            Do While modCommonExtensions.IsIn(vFields, UCase(vName))
                Item = Item + 1
                vName = vItem & "_" & CStr(Item)
            Loop
            vItem = vName

            If IsArray(vFields) Then
                ReDim Preserve vFields(UBound(vFields) + 1)
            Else
                ReDim vFields(1)
            End If
            vFields(UBound(vFields)) = UCase(vItem)

            'Asignamos el valor a la celda
            Rec.Fields.Item(vItem).Value = vItem

            'Mover al siguiente reg
            Data.MoveNext()

        End While

        'Vale y actualizamos el recordset
        Rec.Update()

        RecordsetVerticalToRecordsetHorizontal = Rec

        Rec = Nothing
    End Function
    ''' <summary>
    ''' Each character becomes a zero-padded code of 3 digits, or 5 with UseUnicode, so "AB" becomes
    ''' "065066".
    ''' </summary>
    Public Function StringToASCStreamString(DataString As String, Optional UseUnicode As Boolean = False) As String
        Dim i As Integer, Data2 As ADODB.Stream

        Data2 = New ADODB.Stream

        'Abrimos el stream
        Data2.Open()

        For i = 1 To Len(DataString)

            If UseUnicode Then

                Data2.WriteText(Right$("00000" & AscW(Mid$(DataString, i, 1)), 5))

            Else

                'Añadimos a la cadena que devolvemos
                Data2.WriteText(Right$("000" & Asc(Mid$(DataString, i, 1)), 3))

            End If
        Next i


        ' Writing leaves the stream at its end, so it is rewound before reading.
        Data2.Position = 0
        StringToASCStreamString = Data2.ReadText
        Data2.Close()

    End Function
    Public Function ASCStreamStringToString(DataString As String, Optional UseUnicode As Boolean = False) As String
        Dim i As Integer, Data2 As ADODB.Stream

        Data2 = New ADODB.Stream

        'Abrimos el stream
        Data2.Open()

        ' Decoding needs the same UseUnicode as encoding, so that each chunk of 3 or 5 digits is
        ' one character.
        For i = 1 To Len(DataString) / IIf(UseUnicode, 5, 3)

            If UseUnicode Then

                'Añadimos a la cadena que devolvemos
                Data2.WriteText(ChrW(CInt(Mid$(DataString, 1 + (i - 1) * 5, 5))))
            Else
                'Añadimos a la cadena que devolvemos
                Data2.WriteText(Chr(CShort(Mid$(DataString, 1 + (i - 1) * 3, 3))))
            End If

        Next i

        Data2.Position = 0
        ASCStreamStringToString = Data2.ReadText
        Data2.Close()

    End Function
    ''' <summary>
    ''' Splits Data into chunks of MaxVariableLen joined as FormVarName=chunk&amp;...; 250
    ''' characters with a limit of 100 give three variables, and empty Data gives "FormVarName=".
    ''' </summary>
    Public Function SplitUpRequestString(Data As String, FormVarName As String, Optional MaxVariableLen As Long = 100000) As String
        Dim DataResult As String
        Dim RestOfData As String
        Dim NumVar As Long

        DataResult = String.Empty
        RestOfData = Data

        NumVar = 0

        'Primera variable
        DataResult = DataResult & FormVarName & "=" & Left$(RestOfData, CInt(MaxVariableLen))

        'Quitaremos la cadena insertada y trataremos el resto de variables
        RestOfData = Mid$(RestOfData, MaxVariableLen + 1)

        Do While Len(RestOfData) > 0

            'Insertamos una nueva variable
            NumVar = NumVar + 1
            DataResult = DataResult & "&" & FormVarName & "=" & Left$(RestOfData, CInt(MaxVariableLen))

            'Quitaremos la cadena insertada y trataremos el resto de variables
            RestOfData = Mid$(RestOfData, MaxVariableLen + 1)
        Loop

        SplitUpRequestString = DataResult

    End Function
End Module
