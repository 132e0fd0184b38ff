Option Explicit On

Imports System.IO
Imports Microsoft.VisualBasic.Compatibility


''' <summary>
''' Thin wrappers over the language's +, - and * for each integer type. Overflow follows the
''' project's integer overflow checking setting.
''' </summary>
Public Class UncheckedInteger

    ''' <summary>
    ''' In VB, Byte + Byte stays Byte, so a sum above 255 either throws OverflowException or wraps,
    ''' depending on that setting.
    ''' </summary>
    Public Overloads Shared Function Add(x As Byte, y As Byte) As Byte
        Return x + y
    End Function

    Public Overloads Shared Function Subtract(x As Byte, y As Byte) As Byte
        Return x - y
    End Function

    Public Overloads Shared Function Multiply(x As Byte, y As Byte) As Byte
        Return x * y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Add(x As SByte, y As SByte) As SByte
        Return x + y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Subtract(x As SByte, y As SByte) As SByte
        Return x - y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Multiply(x As SByte, y As SByte) As SByte
        Return x * y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Add(x As UInt16, y As UInt16) As UInt16
        Return x + y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Subtract(x As UInt16, y As UInt16) As UInt16
        Return x - y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Multiply(x As UInt16, y As UInt16) As UInt16
        Return x * y
    End Function

    Public Overloads Shared Function Add(x As Int16, y As Int16) As Int16
        Return x + y
    End Function

    Public Overloads Shared Function Subtract(x As Int16, y As Int16) As Int16
        Return x - y
    End Function

    Public Overloads Shared Function Multiply(x As Int16, y As Int16) As Int16
        Return x * y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Add(x As UInt32, y As UInt32) As UInt32
        Return x + y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Subtract(x As UInt32, y As UInt32) As UInt32
        Return x - y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Multiply(x As UInt32, y As UInt32) As UInt32
        Return x * y
    End Function

    Public Overloads Shared Function Add(x As Int32, y As Int32) As Int32
        Return x + y
    End Function

    Public Overloads Shared Function Subtract(x As Int32, y As Int32) As Int32
        Return x - y
    End Function

    Public Overloads Shared Function Multiply(x As Int32, y As Int32) As Int32
        Return x * y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Add(x As UInt64, y As UInt64) As UInt64
        Return x + y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Subtract(x As UInt64, y As UInt64) As UInt64
        Return x - y
    End Function

    <CLSCompliant(False)>
    Public Overloads Shared Function Multiply(x As UInt64, y As UInt64) As UInt64
        Return x * y
    End Function

    Public Overloads Shared Function Add(x As Int64, y As Int64) As Int64
        Return x + y
    End Function

    Public Overloads Shared Function Subtract(x As Int64, y As Int64) As Int64
        Return x - y
    End Function

    Public Overloads Shared Function Multiply(x As Int64, y As Int64) As Int64
        Return x * y
    End Function
End Class

''' <summary>
''' LZSS coder over byte arrays. All working state is kept in instance fields, so one instance must
''' not run two Compact or UnCompact calls at the same time. The stream holds either a 1 flag bit
''' and 8 literal bits, or a 0 flag bit, a 12-bit window position and a 4-bit length. A 0 flag with
''' position 0 ends the stream.
''' </summary>
Friend Class clsCompression
    ' 				LZSS -- A Data Compression Program
    ' 				(tab = 4 spaces)
    ' ============================================================

    '   the following added so no global variables...

    Private Structure tyTREE
        ''' <summary>
        ''' Links are window positions. UNUSED (0) means no link, and a parent of UNUSED means the
        ''' node is not in the tree.
        ''' </summary>
        Dim parent As Short
        Dim smaller_child As Short
        Dim larger_child As Short
    End Structure

    ''' <summary>
    ''' 12 index bits address every slot of the 4096-byte window, since 2^12 = 4096.
    ''' </summary>
    Private Const INDEX_BC As Short = 12 ' 12 bits */
    ''' <summary>
    ''' The 4 length bits hold the match length minus 2, so lengths 2 to 17 fit as 0 to 15. That is
    ''' why LOOK_SIZE is 17.
    ''' </summary>
    Private Const LENGTH_BC As Short = 4 ' 4 bits */
    ''' <summary>
    ''' A pair costs 17 bits and a literal 9. Matches of length 0 or 1 are sent as literals, and a
    ''' 2-byte match (17 bits against 18) is sent as a pair.
    ''' </summary>
    Private Const BREAK_EVEN As Short = 1 ' If match_length <= BREAK_EVEN then replace is cheaper than store */

    ''' <summary>
    ''' Must stay a power of two, because Mod_Window wraps positions with And (WINSIZE - 1).
    ''' </summary>
    Private Const WINSIZE As Short = 4096 ' sliding window or buffer iize...or in this case the 'dictionary' size */
    Private Const LOOK_SIZE As Short = 17 ' buffer size...we use 17 bytes for this...plus the look ahead space is 16 bytes for each node */

    ''' <summary>
    ''' Position 0 doubles as the null link, so it is never inserted as a tree node. That keeps
    ''' position 0 free to mark the end of the stream.
    ''' </summary>
    Private Const UNUSED As Short = 0 ' need?? */
    ''' <summary>
    ''' The root sentinel sits one past the last window position, so Tree needs WINSIZE + 1 slots, 0
    ''' to 4096.
    ''' </summary>
    Private Const TREE_ROOT As Short = WINSIZE

    Private Tree() As tyTREE ' dynamic array holds all the nodes
    Private Window() As Byte ' sliding window character array

    Private mMask As Byte
    Private mRack As Byte
    Private mEof As Boolean
    Private Infile() As Byte
    Private Outfile() As Byte
    ''' <summary>
    ''' Highest valid index of Infile (its UBound), not its length. It is -1 for an empty array.
    ''' </summary>
    Private InLen As Integer ' length of infile
    ''' <summary>
    ''' Next index getc will read.
    ''' </summary>
    Private InCnt As Integer ' incremented by one each time getc is called
    ''' <summary>
    ''' Highest index currently allocated in Outfile. putc grows the array once OutCnt passes it.
    ''' </summary>
    Private OutLen As Integer
    ''' <summary>
    ''' Count of bytes written so far, which is also the next index putc writes.
    ''' </summary>
    Private OutCnt As Integer

    Public Sub New()
        Class_Initialize()
    End Sub

    Private Sub InitializeLZSS()
        ' Only indices 0 to 4095 are reached, through Mod_Window.
        ReDim Window(WINSIZE)
    End Sub

    Private Function GetFile(ByRef filename As String) As Byte()
        Dim nFileNum As Short
        Dim bytFileBuffer() As Byte
        ' Returns Nothing when the file does not exist. An existing empty file gives a zero-length
        ' array instead.
        If Dir(filename) = "" Then Exit Function
        nFileNum = FreeFile()
        FileOpen(nFileNum, filename, OpenMode.Binary, OpenAccess.Read)
        If LOF(nFileNum) > 0 Then
            ReDim bytFileBuffer(CInt(LOF(nFileNum) - 1))
            FileGet(nFileNum, bytFileBuffer)
        Else
            ReDim bytFileBuffer(-1)
        End If
        FileClose(nFileNum)
        GetFile = bytFileBuffer
    End Function

    Private Sub WriteToFile(filename As String, ByRef data() As Byte)
        Dim nFileNum As Short
        nFileNum = FreeFile()
        If File.Exists(filename) Then File.Delete(filename)
        FileOpen(nFileNum, filename, OpenMode.Binary, OpenAccess.Write)
        FilePut(nFileNum, data)
        FileClose(nFileNum)
    End Sub

    Public Function CompactString(sourceString As String) As String
        Dim bytes() As Byte
        Dim destBytes() As Byte
        ' The compressed bytes come back two to a character, copied as they are rather than
        ' decoded, so that no byte pair is replaced. An odd count gets a zero byte after the end
        ' marker. UncompactString copies the characters back to bytes the same way.
        bytes = System.Text.Encoding.Unicode.GetBytes(sourceString)
        destBytes = Compact(bytes)
        Dim destChars((destBytes.Length + 1) \ 2 - 1) As Char
        System.Buffer.BlockCopy(destBytes, 0, destChars, 0, destBytes.Length)
        CompactString = New String(destChars)
    End Function

    Public Function UncompactString(sourceString As String) As String
        Dim bytes() As Byte
        Dim destBytes() As Byte
        ReDim bytes(Len(sourceString) * 2 - 1)
        System.Buffer.BlockCopy(sourceString.ToCharArray(), 0, bytes, 0, bytes.Length)
        destBytes = UnCompact(bytes)
        UncompactString = System.Text.Encoding.Unicode.GetString(destBytes)
    End Function

    Public Sub CompactFile(sourcefilename As String, compressedfilename As String)
        Dim bytes() As Byte
        Dim destBytes() As Byte

        bytes = GetFile(sourcefilename)
        destBytes = Compact(bytes)
        WriteToFile(compressedfilename, destBytes)
        bytes = Nothing
        destBytes = Nothing
    End Sub

    Public Sub UnCompactFile(sourcefilename As String, uncompressedfilename As String)
        Dim bytes() As Byte
        Dim destBytes() As Byte

        bytes = GetFile(sourcefilename)
        destBytes = UnCompact(bytes)
        WriteToFile(uncompressedfilename, destBytes)
        bytes = Nothing
        destBytes = Nothing
    End Sub

    ''' <summary>
    ''' Bytes is read but not written. The caller gets a separate array back.
    ''' </summary>
    Public Function Compact(ByRef Bytes() As Byte) As Byte()
        ReDim Tree(WINSIZE) ' reset tree to initial condition...

        mRack = 0
        mMask = 128
        mEof = False

        InCnt = 0 ' input array pointer
        OutCnt = 0 ' output array pointer

        ' InLen is the last index, so an empty input gives -1 and a one-byte input gives 0.
        InLen = UBound(Bytes)
        ' The first guess for the output size is the input size. putc grows the array when
        ' compression expands the data.
        ReDim Outfile(InLen)
        OutLen = UBound(Outfile)
        Infile = CType(VB6.CopyArray(Bytes), Byte())
        LZSScompress()
        ' Releases the node array. The next Compact rebuilds it with ReDim.
        Tree = Nothing
        ' Keeps OutCnt + 1 slots: the written bytes plus one slot at index OutCnt that putc never
        ' wrote.
        ReDim Preserve Outfile(OutCnt)
        Compact = CType(VB6.CopyArray(Outfile), Byte())
    End Function

    Public Function UnCompact(ByRef Bytes() As Byte) As Byte()
        mRack = 0
        mMask = 128
        mEof = False

        InCnt = 0 ' input array pointer
        OutCnt = 0 ' output array pointer

        InLen = UBound(Bytes)
        ' Starting room for about four times the input: a 100-byte input has UBound 99, which
        ' gives Outfile(396). putc grows it past that.
        ReDim Outfile(Math.Max(InLen * 4, 0))
        OutLen = UBound(Outfile)
        Infile = CType(VB6.CopyArray(Bytes), Byte())
        LZSSdecompress()
        ' The slot at index OutCnt was never written by putc, so it is always zero.
        ReDim Preserve Outfile(OutCnt)
        ' Drops that zero slot, leaving exactly the OutCnt decoded bytes. With no output this
        ' becomes an empty array.
        If Outfile(UBound(Outfile)) = 0 Then ReDim Preserve Outfile(OutCnt - 1)
        UnCompact = CType(VB6.CopyArray(Outfile), Byte())
    End Function

    Private Sub putc(ByRef c As Byte)
        'output the compressed array with c
        'c represents a byte...sort of
        '1 bit or 8 bits, etc, depending on the call

        'output to the 'Outfile' array

        If OutCnt > OutLen Then
            ' Grows by a quarter, but always at least to OutCnt so that small arrays still gain
            ' room. OutLen 99 grows to 124. OutLen 0 with OutCnt 1 grows to 1, because CInt(0 *
            ' 1.25) is 0.
            ReDim Preserve Outfile(Math.Max(CInt(OutLen * 1.25), OutCnt))
            OutLen = UBound(Outfile)
        End If
        Outfile(OutCnt) = c
        OutCnt += 1
    End Sub

    Private Function getc() As Byte
        'this reads the standard input
        'which for our case is the 'infile' in a single byte form

        ' stop end of array crashes
        If Not (InCnt > InLen) Then
            getc = Infile(InCnt) ' read lookahead buffer
            InCnt += 1
        Else
            ' Past the end the function returns 0 and only sets mEof. Every caller must test mEof
            ' right after the call. mEof stays set until the next Compact or UnCompact.
            mEof = True
        End If
    End Function

    Private Sub LZSScompress()
        Dim c As Byte
        Dim j As Short

        Dim r As Short ' = 1
        Dim lInsertP As Short
        Dim lReplaceP As Short
        Dim lLookAheadBytes As Short
        Dim lMatchLength As Short
        Dim lMatchPosition As Short
        Dim brit As Boolean
        Dim bytC As Byte

        ' Starts at 1, not 0, because position 0 is the null link and cannot be a tree node. The
        ' decompressor also starts at 1 so that positions line up.
        r = 1

        ' This deals with the fact that field is blank
        '  leave space spot 0 for the trees null spot...it's by definition in LZSS!!!
        ' therefore, to fill the 'look ahead' head to capacity, we put a char byte in
        ' the holding window array, at value *r+*s *r = LOOK_SIZE  *s = s (0-LOOK_SIZE)
        ' this ensures a full 'look ahead buffer' initially...

        lLookAheadBytes = 0 ' capacity of LookAheadBuffer
        ' Loads the look-ahead into window positions 1 to 17. Input shorter than 17 bytes loads
        ' only that many.
        Do
            c = getc()
            If mEof Then Exit Do
            Window(r + lLookAheadBytes) = c
            lLookAheadBytes += 1
        Loop Until lLookAheadBytes >= LOOK_SIZE
        ' lInsertP counts the bytes still in the look-ahead. It only shrinks once the input runs
        ' out, and the main loop ends when it reaches 0.
        lInsertP = lLookAheadBytes

        '   Init the tree with null spot to look ahead buffer....Tree_Init(R)....
        Tree_Init(r)
        '           Qhh        qhh'hhhhhr
        'r = node    Iii Tree   Iii'left child--r - c
        '                       ivv'right child--r + c
        '           qss        qss'hhhhhs
        '
        '           1    2    3    4    5    6
        '
        '   3 is item root node of Tree array of tyTree (Array of 4097)
        '   4 is parent of root (3)...in this case the null spot
        '   6 is a temp to hold the 'node itself ..r
        '   1 and 5 are left and right branches .... this are r - c and r + c respectively

        lMatchLength = 0 ' length of string match
        Do While lInsertP > 0

            ' Tree_Add always compares a full 17 bytes of window, so a match can run past the
            ' bytes really left. Clamp it to lInsertP.
            If lMatchLength > lInsertP Then lMatchLength = lInsertP
            If lMatchLength <= BREAK_EVEN Then
                ' this simply tells us IF we output a chat byte OR a string index length pair
                ' in or output stream
                ' just like in decompression...we read a bit, BREAK_EVEN simply indicats
                ' if that bit is 1 then a plain char...a zero indicates a string index pair...
                brit = True
                OutputBit(brit)
                bytC = Window(r)

                ' Only the low 8 bits of the widened byte are written.
                OutputBits(bytC, 8)
                lReplaceP = 1
                '              /* Send one character */
            Else
                brit = False
                OutputBit(brit)
                ' lMatchPosition is never 0 here, because position 0 is never added to the tree.
                ' So a pair cannot be mistaken for the end marker.
                OutputBits(lMatchPosition, INDEX_BC)
                ' Lengths 2 to 17 become 0 to 15. For a 5-byte match the 4 bits hold 3.
                bytC = CByte(lMatchLength - 2)
                OutputBits(bytC, LENGTH_BC)
                lReplaceP = lMatchLength
                '              /* Send index and length */
            End If
            ' Advances once per byte consumed: one step for a literal, lMatchLength steps for a
            ' pair.
            For j = 1 To lReplaceP
                ' initial r + 17 because we want to delete the 'oldest string' that falls off the window...
                ' in all cases *r value will be same since moves with *s value each time thru this loop,
                ' so Mod_Window basically runs 0-17 on r+17...it seems a bit inral when you think about it...
                Tree_Delete(Mod_Window(r + LOOK_SIZE))
                c = getc()
                If mEof Then
                    ' With no byte to load, the look-ahead shrinks by one instead.
                    lInsertP -= 1
                Else
                    Window(Mod_Window(r + LOOK_SIZE)) = c
                End If
                r = Mod_Window(r + 1)
                ' Once the look-ahead is empty there is no string at r to insert or match.
                If lInsertP > 0 Then _
                  lMatchLength = Tree_Add(r, lMatchPosition)
            Next j

        Loop
        ' End marker: a 0 flag followed by a 12-bit position of 0.
        brit = False
        OutputBit(brit) ' /* Send match_length 0 means end */
        OutputBits(CShort(0), INDEX_BC)
        ' /*Flush_Bit_Buffer();	 I think this flush is redunant
        ' since search tree deletes all remaining nodes
        '     write all undel;eted nodes exactly...
        '           Qhh        qhh'hhhhhr
        'r = node    Iii Tree   Iii'left child--r - c
        '                       ivv'right child--r + c
        '           qss        qss'hhhhhs
    End Sub


    Private Sub LZSSdecompress()
        Dim r As Short ' = 1
        Dim c As Byte
        Dim pos As Short
        Dim lenny As Short

        ' Must start at 1 like the compressor, so that encoded positions address the same window
        ' slots.
        r = 1

        Do
            ' At the end of input InputBit returns False and InputBits returns 0. Running out of
            ' data therefore reads as the end marker and stops the loop.
            If InputBit() Then
                c = CByte(InputBits(8))
                ' /* send prefix bit to indicate next character is an uncompressed character */
                putc(c)
                ' Every output byte also goes into the window, keeping it identical to the
                ' compressor's window.
                Window(r) = c
                r = Mod_Window(r + 1)

            Else
                pos = InputBits(INDEX_BC)
                If pos = 0 Then
                    Exit Do
                    '         /* send prefix bit to indicate next character is a compresses string offset */
                    '         /* Flush_Bit_Buffer();  I think the flushing is redundant here*/
                End If

                lenny = InputBits(LENGTH_BC)
                ' The stored value is length minus 2. With lenny = stored + 1, the loop from 0 to
                ' lenny copies stored + 2 bytes, so a stored 3 gives 5 bytes.
                lenny = CShort(lenny + 1)

                ' /* send prefix bit to indicate next character is a compresses string length */
                'the simple diff is that we count and put the chars out until length is satisfied 'repeating...
                Dim looper As Short
                ' Copies one byte at a time and writes each into the window before the next read,
                ' so a match may overlap the bytes it produces. With pos one behind r, the last
                ' byte repeats lenny + 1 times.
                For looper = 0 To lenny

                    c = Window(Mod_Window(pos + looper))
                    putc(c)

                    Window(r) = c
                    r = Mod_Window(r + 1)
                Next looper

                '/*  send each uncompressed character of same length
                '	 in order of output it to serial after recall value out
                '	 of table */
            End If
        Loop
    End Sub

    Private Function Mod_Window(ByRef A As Short) As Short
        ' And with 4095 keeps the low 12 bits: 4100 gives 4 and 4096 gives 0. For the non-negative
        ' values used here this equals Mod 4096.
        Mod_Window = CShort(CShort(A) And CShort(WINSIZE - 1))
    End Function

    ''' <summary>
    ''' Makes R the only node, hung off the root's larger_child, where Tree_Add starts every search.
    ''' </summary>
    Private Sub Tree_Init(ByRef R As Short)
        ' start up with an empty tree...for this situation, we only
        ' have the root or the base of the tree and it has no children...
        '
        '       Qhh          qhh'hhhhhr
        'r = node    Iii Tree     Iii'left child--r - c
        '                         ivv'right child--r + c
        '           qss         qss'hhhhhs
        '   tree has 0 - winsize elements in it (4097)...this is the item position itself
        '   Tree is a balanced binary tree of zero - winsize items...(just an array)
        '  we want to put something in the 'end of the array called the null spot....i nthis case
        '   the index of the end of the aray represtened by winsize...
        Tree(TREE_ROOT).larger_child = R
        Tree(R).parent = TREE_ROOT
        Tree(R).larger_child = UNUSED
        Tree(R).smaller_child = UNUSED
    End Sub

    ''' <summary>
    ''' Removes old_node from the tree if it is present. A node whose parent is UNUSED is not in the
    ''' tree and is left alone.
    ''' </summary>
    Private Sub Tree_Delete(ByRef old_node As Short)
        ' if the right or left child is 0 then we have reached
        ' a null node in the tree during our recursive serarch
        ' and therefore we want to delete the node of interest from the
        ' tree...

        Dim node As Short

        ' INCREDIBLE...if value OldNode = 0 then immieditaely return
        ' this saves a lot of processing

        If Tree(old_node).parent = UNUSED Then Exit Sub

        ' if no larger childreen of Op Node's parent then
        ' Transfer it up
        '
        '           Qhh        qhh'hhhhhr
        'r = node    Iii Tree   Iii'left child--r - c
        '                       ivv'right child--r + c
        '           qss        qss'hhhhhs
        '
        '           1    2    3    4    5    6
        '
        '   3 is item root node of Tree array of tyTree (Array of 4097)
        '   4 is parent of root (3)...in this case the null spot
        '   6 is a temp to hold the 'node itself ..r
        '   1 and 5 are left and right branches .... this are r - c and r + c respectively

        If Tree(old_node).larger_child = UNUSED Then
            'scenario one--
            ' xfer the smaller child into the place and take parent....
            Tree_Contract(old_node, Tree(old_node).smaller_child)
        ElseIf Tree(old_node).smaller_child = UNUSED Then
            ' Scenario 2 xfer larger child in to place and parent...
            Tree_Contract(old_node, Tree(old_node).larger_child)
        Else
            ' old_node has both left and right children, so replace
            '  with the in-order successor

            node = Tree_Findnext(old_node)
            ' The predecessor is unlinked first. It has no larger child, so this takes the
            ' one-child path. Only after that can it take over old_node's parent and both
            ' children.
            Tree_Delete(node)
            Tree_Replace(old_node, node)
        End If
    End Sub

    ''' <summary>
    ''' Inserts the 17-byte string at new_node into the search tree. Returns the longest match seen
    ''' on the way down (0 to 17) and puts its position in match_position. For new_node 0 nothing is
    ''' inserted, 0 is returned and match_position is left unchanged.
    ''' </summary>
    Private Function Tree_Add(ByVal new_node As Short, ByRef match_position As Short) As Short
        Dim Temper As Short
        Dim mtry As Short 'things that were homeless !!!
        Dim ptr As Short
        Dim match_length As Short
        Dim plength As Short
        Dim pw As Short
        Dim N As Short

        match_length = 0 ' detailed varibl at outerparms
        If new_node <> 0 Then
            ptr = Tree(TREE_ROOT).larger_child


            Do
                ' *
                ' Examine if existing string N will match new string at the current node
                ' ptr do this by reregencing node pointer (*ptr) to charachers of strings
                '   they be entered in the Tree
                '
                '   # is an actual string starting at 0 for Win 0 A 10 Win @ 45 I am 40 a 40
                '       Qhh        qhh'hhhhhr
                'r = node    Iii Tree   Iii'left child--r - c
                '                       ivv'right child--r + c
                '           qss        qss'hhhhhs
                '
                '           1    2    3    4    5    6
                '
                '   3 is item root node of Tree array of tyTree (Array of 4097)
                '   4 is parent of root (3)...in this case the null spot
                '   6 is a temp to hold the 'node itself ..r
                '   1 and 5 are left and right branches .... these are 'r' - 'c' and 'r' + 'c' respectively

                '* The way this works, is that once we have root *pw set
                ' to TREE_ROOT, the Tree.char...i.e. the #starting character ,
                '  it never changes, However, the window character from 0-16 does
                ' if we find a match on one or all the 16 next characters we assume
                ' what we R canonical... Tree.parent is a link to next similar string,
                ' note that the items act like a linked list, imbedded, not
                ' recursive, so when the window [0-16] moves, the Tree.char changes
                ' note also that some window strings will be different. Doing as above,
                ' we are essentially using ptr to  point to different starting place
                ' keeping old_node as it is the root of the current tree and we always want
                ' to have quick access to it, rather than having to search
                ' keep in mind that window doesn't really change, however
                ' as long as LZSScompress works by moving r up each time it's called
                ' r hits up against the sliding window length and then Mod_window goes around to beginning
                ' at the same time LZSScompress Then creates again r +1 command ( Mod_window creates)
                ' again the windows character that r soints to is the length of the token list
                ' which is 4097 ( 0-winsize) incl null spot
                '
                '           Qhh        qhh'Char  'hhhhh'po  r
                'r = node    Iii Tree   Iii'left child--r - c
                '                       ivv'right child--r + c
                '           qss        qss'hhhhhs
                '
                '           1    2    3    4    5    6

                plength = 0
                ' Compares up to LOOK_SIZE bytes. plength ends as the count of equal leading
                ' bytes, and N as the difference of the first unequal pair, or 0 when all 17
                ' match.
                Do
                    Temper = CShort(new_node + plength)
                    pw = Window(Mod_Window(CShort(Temper)))
                    Temper = CShort(ptr + plength)
                    N = CShort(pw - CShort(Window(Mod_Window(CShort(Temper)))))
                    'Addding up N must be 0 at outer end if matching characters at ptr ++
                    'i.e. Window(Ptr++)...?
                    'or
                    If N <> 0 Then Exit Do
                    plength += 1
                Loop Until plength >= LOOK_SIZE

                'so outer loop will stop if N <> 0 and a char in window with
                ' a char in the tree does NOT match, OR if the inner loop ME20 runs to
                ' completion, ie. ME20 corresponds to 17 chars...when this happends
                ' match position is set to *ptr, since all the chars match
                ' Matchlength is set to the maximum amount of charachters matched
                ' or to the first non matching Window(match) character at match_length + 1
                '
                '
                '           Qhh        qhh'Char  'hhhhh'po  r
                '   ptr    Iii Tree   Iii'left child--r - c
                '                       ivv'right child--r + c
                '           qss        qss'hhhhhs
                '
                '           1    2    3    4    5    6

                If plength >= match_length Then
                    ' hold it...if the current length of probed Tree is < = highest yet
                    ' remember the position and set the highest to the new level
                    ' but if we are below BREAK_EVEN we have enough here to most certainly
                    ' anticipate the replacement b/c match length will 'run and reset'
                    ' its as simple as that!!!....


                    match_length = plength
                    ' The test is >=, so a later node on the path that ties the best length
                    ' replaces the earlier one.
                    match_position = ptr
                    ' A full 17-byte match means new_node has the same key as ptr. new_node takes
                    ' ptr's place and ptr leaves the tree, so each key is kept once, at its newest
                    ' position.
                    If match_length >= LOOK_SIZE Then
                        ' splice in the node as child of parent
                        ' replacing old node...reflect this with null pointers for
                        ' items changed/deleted
                        Tree_Replace(ptr, new_node)

                        Tree_Add = match_length
                        Exit Function
                    End If
                End If
                ' N < 0 means the new string sorts below ptr's string, so the search goes down the
                ' smaller side.
                If N < 0 Then
                    ' a smaller window string goes down the smaller child
                    mtry = Tree(ptr).smaller_child
                Else
                    mtry = Tree(ptr).larger_child
                End If
                ' what happens if you have a match...reigon 16
                If mtry = UNUSED Then
                    ' if the search reach a null spot OR a childless node
                    ' then assign the Tree smaller/larger child to be the
                    'node preor to the null node item or possible childless node
                    ' fill in the parent and the child in the item to be entered
                    '
                    '           Qhh        qhh'Char  'hhhhh'po  r
                    '   ptr    Iii Tree   Iii'left child--r - c
                    '                       ivv'right child--r + c
                    '           qss        qss'hhhhhs
                    '
                    '           1    2    3    4    5    6
                    '
                    ' check this out...

                    If N < 0 Then
                        ' The new node becomes a leaf on the side the last comparison chose.
                        Tree(ptr).smaller_child = new_node
                    Else
                        Tree(ptr).larger_child = new_node
                    End If
                    ' new node needs a parent assigned here,
                    '  larger and smaller children set to null
                    Tree(new_node).parent = ptr
                    Tree(new_node).larger_child = UNUSED
                    Tree(new_node).smaller_child = UNUSED

                    ' return the total lemngth of the most recent

                    Tree_Add = match_length

                    ' EXIT this beast of a routine, once we've finally entered it all
                    ' and returned the ptr to what compression
                    ' will go on to replace with code...
                    Exit Function
                End If

                ptr = mtry
            Loop
        End If
    End Function


    ''' <summary>
    ''' Splices old_node out by letting new_node take its place under the same parent. new_node is
    ''' old_node's only child, or UNUSED. old_node is then marked as outside the tree.
    ''' </summary>
    Private Sub Tree_Contract(ByRef old_node As Short, ByRef new_node As Short)
        ' new_node gets parent and becomes opnew parent
        ' old_node in this case becoes the

        ' /*put onodes parent the the new now parent
        ' of old node...simply move by parent pointer
        '      qhh Tree/parent'hhr  the op node is just a virtual segment
        '      Iii           Iii        an we direct ..   /'hhr
        '      qss           qss'hhs   \ \'old_node is new_node,we look up our nodes
        '                               qss'hhhs parent, to see where OP node would go
        '   qhh'hhhr                    qhh'Tree.parnt = Tree[onodepar].lerger else
        '   Iii OpNode'newnode          Iii   Tree.[on])/ld_node = newnode'hr
        '   qss'hhhs                    qss'hhhhhhhhhhhhhhhhhhhhhhhhhhhhhhhhhhs

        ' /* replace orig node with big nu node by
        '  changing up the parent Tree.pointers/parent nodes...OP becomes master node
        '           qhh'hhhr        qhh'Tree.parent
        'OPnode'newnode        iiiiiiiiiiiiiiiiih'OP node is new node
        '          iiiiiiiiiiiiiiiiiiiiiiiiiiis'now for Treenew node parent we become OP
        '          qss'hhhhhhhhhhhhhhhhhhhhhhs
        'On is the tree op node is the master...we get it
        '   INCREDIBLY ELEGANT method of transfering up the larger cartheter
        '   by changing OP parent node to the newnode parent, and then
        '   changing the parent to be the master, or new node parent...

        Tree(new_node).parent = Tree(old_node).parent
        ' The larger side is tested first. Any other case is treated as the smaller side.
        If Tree(Tree(old_node).parent).larger_child = old_node Then
            ' the same goes for node larger and smaller child cause, remember that
            ' the children have a parent pointer and the larger and smaller childrens
            ' pointers are null  right now...
            Tree(Tree(old_node).parent).larger_child = new_node
        Else
            Tree(Tree(old_node).parent).smaller_child = new_node
        End If
        Tree(old_node).parent = UNUSED
        'IiR-----
        '6  7     71?? are all parent.id do reflect
        '1  ?     we are now moving up all the parents pointers
        '  11      checkit out----
        '   1      when we get to Tree_delete c1 replacing n1
        '     11  the traverse the parent to decide which child is which
        '      ?  AND DELETE THE  OP NODE FROM The TREE ITSELF....b/c it is a
        '       2  numpty'
    End Sub

    ''' <summary>
    ''' Puts new_node in old_node's exact place, with the same parent link and the same children.
    ''' new_node must already be out of the tree, because its own links are overwritten.
    ''' </summary>
    Private Sub Tree_Replace(ByRef old_node As Short, ByRef new_node As Short)
        Dim OpParent As Short
        ' old_node is parent
        ' new_node is to replace old node with children and leave null spot in list
        OpParent = Tree(old_node).parent
        ' finally we are going to search for the old nodes parent, using the nodes
        ' link it has to it...once we do this, we sub the ops/leq in with the
        ' np/leq or op/req... we also brin in all related intel through both
        ' tree elements (larger and smaller child and place op tree elements in np tree elements
        ' thereby duplicating (and deleting) the old node altogether...

        ' if old nodes parent = node child of old->Tree...replace with new node
        '  so new_node->parent becomes old_node->parent becomes old_node -parent ->left or right..

        '           P
        '   N      / \    N
        '  / \  N /   \ / \
        '      \ / N   \
        '        O      O

        ' Above, both new node "N" and old-node "O" are fand char leaves at the lowest level,
        ' "P" is old nodes parent and since old_node is no the left branch,
        ' Win(op.r-) according to compression...new node will be swapped in for old node......
        '   like this...

        '           P
        '   N      / \    N
        '  / \  N /   \ / \
        '      \ / N   \
        '            O      O

        ' what a concept....

        If Tree(OpParent).smaller_child = old_node Then
            'jump start new node parents smaller child with old_node...
            Tree(OpParent).smaller_child = new_node

        Else
            Tree(OpParent).larger_child = new_node

        End If


        ' Structure assignment copies all three links at once.
        Tree(new_node) = Tree(old_node)
        ' Both children must point back to their new parent.
        Tree(Tree(new_node).smaller_child).parent = new_node
        Tree(Tree(new_node).larger_child).parent = new_node
        Tree(old_node).parent = UNUSED ' remove old node
    End Sub

    ''' <summary>
    ''' Returns the largest node in node's smaller subtree, its in-order predecessor. It is called
    ''' only when node has both children, so smaller_child is a real node. The result has no larger
    ''' child.
    ''' </summary>
    Private Function Tree_Findnext(ByRef node As Short) As Short

        ' stop at node with no right child...recursive order down tree...

        'so see,,,you want to find the lowest numbered child of any given node tin the tree,
        ' you simply search down the tree of numbered child nodes until you find a node with a bNULL" right child,
        ' the node is then the lowest node in the tree, you then delete the node and return its
        ' children to where the old node was...
        '
        '       qhh         qhh'OP.Node   N    qhh
        'NonN'   O      =   Iii Child         Iii'parnt
        '       qss         qss'hhhhhhhhs     qss
        '                                \   /
        '       qhh         qhh'parent    \ / qhh
        '       Iii Opnode  Iii           Y  Iii'Next highest node is returned...
        '       qss         qss'hhhhhhhhhhhss qss
        '                                For above scenario, put OP node in parents larger or smaller child place
        '                                and put the larger/smaller childreens of OPnode as child
        '                                      Ihh'POnode                       Ihh'Child.larger/smaller
        '                         put Ihh'Child simpy assign parent Ihh'Child  put Ihh'Child.parent = old_node parent
        '                                qss'hs                                need to make the parent of the newest node
        '                                   X                                  pointer into the old nodes parent instead of the
        '     qhh'Op Nd       qhh'hhh            /  \        qhh'KILL         new node itself.

        Tree_Findnext = Tree(node).smaller_child
        ' conversely if the node = parents child ( i.e. to the left...default is node being
        '   left child, replace with the ops left child.
        'do not understand why new node needs two sons...yet,on this one...

        Do While (Tree(Tree_Findnext).larger_child <> UNUSED)
            Tree_Findnext = Tree(Tree_Findnext).larger_child
        Loop
    End Function


    ''' <summary>
    ''' Packs bits highest first into mRack. After 8 bits the byte is written and the rack restarts
    ''' at mask 128. Bits 1,0,1,1,0,0,0,1 give &amp;HB1.
    ''' </summary>
    Private Sub OutputBit(ByRef bit As Boolean)
        'stores bit by bit fr;om mRack...
        If bit Then mRack = mRack Or mMask
        ' like in Outputbits...compressor uses right shift to test most left bit that hasn'tbeen looked at yet
        mMask \= 2
        If mMask = 0 Then
            ' once the byte is full do
            putc(mRack)
            'mRack re initialized with bit 7...like 10000000
            'and the mask is OR'd against the rack each time called from above
            ' until a complete char is stored in the rack
            mRack = 0
            mMask = 128
        End If
    End Sub

    ''' <summary>
    ''' Writes the low count bits of code, highest first, through the same rack as OutputBit, so
    ''' flag bits and fields pack with no gaps. Bits of code above count are ignored.
    ''' </summary>
    Private Sub OutputBits(ByRef code As Short, ByRef count As Byte)
        'stores the passed parameter IN THIS CASE
        'the token index or word length bytes into the OutChar array
        'works for both callers of <= and > BREAK_EVEN...


        'i.e. 00000011 0010 0010   output into the outputfile...

        'starting with a bit  current char 1   next bit to look matches the current 1 in the 100's place..
        '                                      next bit shoter to look 0 in 10's place
        ' next bit shooter to look 0 in teh 100's place...
        Dim mask As Short

        ' Top mask for count bits: count 12 gives 2048 and count 8 gives 128.
        mask = CShort(1.0# * 2 ^ (count - 1))


        'we look at all the bits in code...using i here like in  the biggest number?
        Do While mask <> 0

            If (mask And code) <> UNUSED Then
                ' UNUSED == false...test the left most bit's value in code vs. the current position of the mask bite
                ' True--The bit is set in code to be the left most bit in multibyte shortcode
                '   if the bit is set, set the next bit for mask /= 2 in Rack
                '   else readjust the mask to 2 times to the next bit and go through the loop
                ' so default early worker result is o0...result 011...
                ' so, default we set the bit to 0 UNLESS the early value is set to 1...
                ' don't forget we work from the left of the type to the ight and mask as we go...
                ' all you have to remember ias that the formula map for 01 ias 01, no crazy initial values

                mRack = CByte(mRack Or mMask)
            End If
            mMask \= 2 ' ++ second loop  from 100000 to 010000 to 001000 DOWN the mask
            If mMask = 0 Then 'keep track of when the mask reaches 8 bits...
                putc(mRack)
                mRack = 0
                mMask = 128
            End If
            mask \= 2
        Loop
    End Sub

    ''' <summary>
    ''' Reads one bit, highest first, sharing mRack and mMask with InputBits. A new byte is fetched
    ''' only when the mask is back at 128. At the end of input it returns False.
    ''' </summary>
    Private Function InputBit() As Boolean
        'uses the rack to associate with the getc
        ' when mask hits one it is reset...keep using the same rack...
        ' so at time 7 you apparently are sent by getc the next char which
        ' is stored in Rack byte by byte after the masking works from the leftest bit
        ' to the right...
        Dim t As Short
        If mMask = 128 Then
            mRack = getc()
            If mEof Then
                InputBit = False
                Exit Function
            End If
        End If
        t = CShort(mRack And mMask)
        mMask \= 2
        ' Resetting the mask to 128 makes the next call fetch a fresh byte.
        If mMask = 0 Then mMask = 128
        InputBit = (t <> UNUSED)
    End Function

    ''' <summary>
    ''' Reads bit_count bits, highest first, as a number: 0000 0000 0101 read with bit_count 12
    ''' gives 5. If the input ends partway, it returns 0 and drops the bits already read.
    ''' </summary>
    Private Function InputBits(ByRef bit_count As Short) As Short
        'masks and reads from the comp array <= than BREAK..EVEN most
        'likely BREAK_EVEN...
        'key here...
        'indexes into the code input array
        ' if general cond is maintained, index is zero
        ' makes code stored in '000000 '01101 1100 0011
        'treat all the bits ICE TRAYS FROM LEFT TO RIGHT...get or loads current bit to <>o


        ' AT END OF EACH MASK CYCLE WE ARE LOADING THE NEXT TOKEN...
        '
        'bit_count = no of bits in token
        ' n is code to write ...which can either be one of two items
        ' 1. a byte of the char types code
        ' 2. a combo of 12 bits index and 4 bits length all from token array
        '
        Dim vMask As Short
        Dim return_value As Short
        'token index is equal or exceeds BREAK_EVEN

        vMask = CShort(1.0# * (2 ^ (bit_count - 1)))
        return_value = UNUSED
        Do While vMask <> 0

            If mMask = 128 Then

                mRack = getc()
                If mEof Then
                    InputBits = 0
                    Exit Function
                End If
            End If

            ' again  n was index into output token array
            ' so query...why don't bother with the mask against all the bits in the
            '  input array code of n bits???  because if n = 16, we can never findd whats
            ' in bit 0 etc....kinda like that
            '
            ' I like to think again about the direction that the bits
            ' are going here...if we are inputtinig bits into our code
            ' we apply mask to  CODE (1 bit, or 4 or whatever) from left to right
            ' when code hits the end (2^n) we begin again with Mask = mask/2 until
            ' the beast is completely shifted to the right, mask = int(0)

            If (mRack And mMask) <> UNUSED Then
                ' result IOR'd with 1
                ' wbat, if mRck and Mask = 0
                ' if result is £1, return <> 0 meaning not eof
                ' if len = 0 work through all the bits to the left ...
                ' mask/ 2 shifts code bits right by 1 for each go
                ' mask = mask/2 and reset to &H128 when equal 1
                ' the user must call inputbits in some sort of loop...

                return_value = CShort(return_value Or vMask)  ' the value of return value has yet to be
                'determined weget a new token with length > 4 and less than 12
                ' return value and vmask

            End If
            vMask \= 2 ' vmask starts out at 2^11 or whatever pwr of 2 3rd from the left the length dictates
            mMask \= 2
            If mMask = 0 Then mMask = 128
        Loop
        InputBits = return_value
        'rack is a pointer to the current window position as presently defined in memory
    End Function


    Private Sub Class_Initialize()
        InitializeLZSS()
    End Sub

End Class
