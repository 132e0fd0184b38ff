Option Explicit On

''' <summary>
''' Provides Scrambling and Unscrambling functionality
''' </summary>
Friend NotInheritable Class SecString

    Private Sub New()

    End Sub

    ''' <summary>
    ''' Unscrambles a previously scambled string
    ''' </summary>
    ''' <param name="Word">The scrambled string</param>
    ''' <param name="ScrambleKey">The key used to scramble the string</param>
    ''' <returns>The unscrambled String</returns>
    ''' <remarks></remarks>
    Friend Shared Function Unscramble(ByVal Word As String, ByVal ScrambleKey As String) As String

        Dim TransitionTable As Object    ' the table to convert the String to Ascii code.
        Dim iterator As Integer
        Dim StartPos As Integer
        Dim WordAscString As Object
        Dim iterator2 As Integer
        Dim UseUnicode As Boolean
        Dim ScrambleHistory() = New Object(0) {}
        Dim digits As Integer
        Dim ConversionAutomation As Object

        Try 
                                
            'First lets see if our input is a Unicode string
            ConversionAutomation = CreateObject("PLADOWrapper.CADOFactory")

            If Word.StartsWith("UNICODE:", StringComparison.OrdinalIgnoreCase) Then
                UseUnicode = True
                'Remove the unicode identifier and continue processing   
                Word = Mid(Word, 9)
            End If

            'Set the digit length to represent each scrambled character based on whether we are in unicode or ascii modes
            If UseUnicode Then
                digits = 5
            Else
                digits = 3
            End If

            'We need to convert our scramblekey from unicode to ascii
            ScrambleKey = StringToASCStreamString(ScrambleKey, UseUnicode)

            ReDim Preserve ScrambleHistory(Len(ScrambleKey) - 1)
            For iterator = 1 To Len(ScrambleKey)
                ScrambleHistory(iterator - 1) = Mid(ScrambleKey, iterator, 1)
            Next iterator

            'to convert the value into Ascii code by using a object table
            TransitionTable = ConversionAutomation.NewADODBStream

            'to turn the value over the level of an object
            TransitionTable.Open()

            StartPos = 1
            'To start a for-next cycle to convert all values
            For iterator2 = 1 To CInt((Len(Word) / digits))

                If StartPos > ScrambleHistory.GetUpperBound(0) + 1 Then
                    StartPos = 1
                End If

                If UseUnicode Then
                    TransitionTable.WriteText(Microsoft.VisualBasic.Right("00000" & (Convert.ToInt32(Mid(Word, 1 + ((iterator2 - 1) * digits), digits)) - Convert.ToInt32(ScrambleHistory(StartPos - 1))).ToString(), digits))
                Else
                    TransitionTable.WriteText(Microsoft.VisualBasic.Right("000" & (Convert.ToInt32(Mid(Word, 1 + ((iterator2 - 1) * digits), digits)) - Convert.ToInt32(ScrambleHistory(StartPos - 1))).ToString(), digits))
                End If

                StartPos = StartPos + 1
            Next iterator2

            TransitionTable.Position = 0

            WordAscString = ASCStreamStringToString(TransitionTable.ReadText(), UseUnicode)

            Return WordAscString

        Catch ex As Exception

            Throw

        Finally

            If Not ConversionAutomation Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ConversionAutomation)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Scrambles a String
    ''' </summary>
    ''' <param name="Word">The string that you want to scramble</param>
    ''' <param name="ScrambleKey">The key used to scramble the String</param>
    ''' <param name="UseUnicode">Tells the function whether to scramble with ASCII or Unicode characters</param>
    ''' <returns>The scrambled string</returns>
    ''' <remarks></remarks>
    Friend Shared Function Scramble(ByVal Word As String, ByVal ScrambleKey As String, Optional ByVal UseUnicode As Boolean = False) As String

        Dim TransitionTable As Object    'Table used to turn the String into its ASCII (or Unicode) values
        Dim iterator As Integer
        Dim StartPos As Integer
        Dim WordAscString As String
        Dim ScrambleHistory() = New Object(0) {}
        Dim iterator2 As Integer
        Dim digits As Integer
        Dim ConversionAutomation As Object

        Try                                          

            ConversionAutomation = CreateObject("PLADOWrapper.CADOFactory")
            
            'Turn the string into Ascii code
            WordAscString = StringToASCStreamString(Word, UseUnicode)

            'Convert the ScrambleKey to ASCII
            ScrambleKey = StringToASCStreamString(ScrambleKey, UseUnicode)

            If UseUnicode Then
                digits = 5
            Else
                digits = 3
            End If

            'This Array holds the digits of the Scramble Key.
            ReDim Preserve ScrambleHistory(Len(ScrambleKey) - 1)
            For iterator = 1 To Len(ScrambleKey)
                ScrambleHistory(iterator - 1) = Mid(ScrambleKey, iterator, 1)
            Next iterator

            'the table to convert the String to Ascii code.
            TransitionTable = ConversionAutomation.NewADODBStream
            ' to turn the value over the level of an object.
            TransitionTable.Open()

            StartPos = 1
            'to start a for-next cycle to convert all values.
            iterator2 = 1
            Do While iterator2 < Len(WordAscString)

                If StartPos > ScrambleHistory.GetUpperBound(0) + 1 Then
                    StartPos = 1
                End If

                If UseUnicode Then
                    TransitionTable.WriteText(Microsoft.VisualBasic.Right("00000" & (Convert.ToInt64(Mid(WordAscString, iterator2, digits)) + Convert.ToInt64(ScrambleHistory(StartPos - 1))), digits))
                Else
                    TransitionTable.WriteText(Microsoft.VisualBasic.Right("000" & (Convert.ToInt64(Mid(WordAscString, iterator2, digits)) + Convert.ToInt64(ScrambleHistory(StartPos - 1))), digits))
                End If

                StartPos = StartPos + 1
                iterator2 = iterator2 + digits
            Loop

            'If we were working with Unicode (and not ASCII characters) then add the unicode identifier
            TransitionTable.Position = 0

            Return If(UseUnicode, "UNICODE:", "") & TransitionTable.ReadText()

        Catch ex As Exception

            Throw

        Finally
            If Not ConversionAutomation Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ConversionAutomation)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Converts an ascii/unicode stream string into its ascii/unicode string values.
    ''' </summary>
    ''' <param name="DataString">stream string with values to turn into string</param>
    ''' <returns>String which contains the converted string</returns>
    ''' <remarks></remarks>
    Friend Shared Function ASCStreamStringToString(ByVal DataString As String, Optional ByVal UseUnicode As Boolean = False) As String

        Dim TransitionTable As Object ' the table to convert the String to Ascii code.
        Dim iterator As Short
        Dim Value As String
        Dim ConversionAutomation As Object

        Try               
            ConversionAutomation = CreateObject("PLADOWrapper.CADOFactory")

            TransitionTable = ConversionAutomation.NewADODBStream
            ' to turn the value over the level of an object.
            TransitionTable.Open()

            ' to start a for-next cycle to convert all values.
            For iterator = 1 To CInt((Len(DataString) / 3))

                Try
                    Value = Mid(DataString, 1 + ((iterator - 1) * 3), 3)

                    If Not Value = "" Then
                        TransitionTable.WriteText(Chr(Convert.ToInt32(Value)).ToString())
                    End If

                Catch ex As Exception

                    Throw

                End Try

            Next iterator

            TransitionTable.Position = 0

            ' to turn the value from the level of an object into a string.
            Return TransitionTable.ReadText()

        Catch ex As Exception

            Throw

        Finally

            If Not ConversionAutomation Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ConversionAutomation)
            End If

        End Try

    End Function

    ''' <summary>
    ''' Converts a Unicode or ASCII string into its ascii analogue (ie. a 3 digit number for each character) 
    ''' </summary>
    ''' <param name="DataString">String which you want to convert.</param>
    ''' <param name="UseUnicode">A boolean flag denoting whether to use unicode or ASCII nnotation. Defaults to false (ie. ASCII).</param>
    ''' <returns>String which contains the ascii numbers of the converted string</returns>
    ''' <remarks></remarks>
    Friend Shared Function StringToASCStreamString(ByVal DataString As String, Optional UseUnicode As Boolean = False) As String

        Dim iterator As Integer
        Dim TransitionTable As Object ' the table to convert the String to Ascii code.
        Dim ConversionAutomation As Object

        Try                                        
            ConversionAutomation = CreateObject("PLADOWrapper.CADOFactory")

            TransitionTable = ConversionAutomation.NewADODBStream
            ' to turn the value over the level of an object.
            TransitionTable.Open()
            ' to start a for-next cycle to convert all values.
            For iterator = 1 To Len(DataString)

                If UseUnicode Then
                    ' Record the unicode value of the character, 
                    ' assuming it's in the 0-65000 unicode range

                    If AscW(Mid(DataString, iterator, 1)) > 65000 Then
                        System.Diagnostics.Debugger.Break()
                    End If
                    TransitionTable.WriteText(Microsoft.VisualBasic.Right("00000" & AscW(Mid(DataString, iterator, 1)), 5))
                Else
                    ' Record the Ascii value of the character
                    TransitionTable.WriteText(Microsoft.VisualBasic.Right("000" & Asc(Mid(DataString, iterator, 1)), 3))
                End If

            Next iterator

            TransitionTable.Position = 0

            ' to turn the value from the level of an object into a String.
            Return TransitionTable.ReadText()

        Catch ex As Exception

            Throw

        Finally
            If Not ConversionAutomation Is Nothing Then
                System.Runtime.InteropServices.Marshal.ReleaseComObject(ConversionAutomation)
            End If

        End Try

    End Function

End Class
