' Provides wrap-around addition, subtraction and multiplication for each built-in integer type,
' returning the low bits of the exact result instead of raising an overflow exception. Types
' narrower than 64 bits are widened to Integer, Long or ULong and then masked to their own width.
' For signed types, the value is shifted by half the range before masking and shifted back
' afterwards. The ULong methods need no wider type, and the Long methods reinterpret their bits as
' ULong and reuse those methods.
Option Strict Off
Option Explicit On


Friend Class UncheckedInteger

    Public Shared Function Add(ByVal x As Byte, ByVal y As Byte) As Byte
        Return CByte((CInt(x) + y) And &HFF)
    End Function

    Public Shared Function Subtract(ByVal x As Byte, ByVal y As Byte) As Byte
        Return CByte((CInt(x) - y) And &HFF)
    End Function

    Public Shared Function Multiply(ByVal x As Byte, ByVal y As Byte) As Byte
        Return CByte((CInt(x) * y) And &HFF)
    End Function

    <CLSCompliant(False)> Public Shared Function Add(ByVal x As SByte, ByVal y As SByte) As SByte
        ' Adding 128 before masking and subtracting it afterwards maps the low byte into
        ' -128..127. For 100 + 100: (328 And 255) - 128 = 72 - 128 = -56, the two's-complement
        ' wrap.
        Return CSByte(((CInt(x) + y + 128) And &HFF) - 128)
    End Function

    <CLSCompliant(False)> Public Shared Function Subtract(ByVal x As SByte, ByVal y As SByte) As SByte
        Return CSByte(((CInt(x) - y + 128) And &HFF) - 128)
    End Function

    <CLSCompliant(False)> Public Shared Function Multiply(ByVal x As SByte, ByVal y As SByte) As SByte
        Return CSByte(((CInt(x) * y + 128) And &HFF) - 128)
    End Function

    <CLSCompliant(False)> Public Shared Function Add(ByVal x As UShort, ByVal y As UShort) As UShort
        Return CUShort((CInt(x) + y) And &HFFFF)
    End Function

    <CLSCompliant(False)> Public Shared Function Subtract(ByVal x As UShort, ByVal y As UShort) As UShort
        Return CUShort((CInt(x) - y) And &HFFFF)
    End Function

    <CLSCompliant(False)> Public Shared Function Multiply(ByVal x As UShort, ByVal y As UShort) As UShort
        ' Widened to Long because a UShort product can reach 65535 × 65535, which is past the
        ' Integer range.
        Return CUShort((CLng(x) * y) And &HFFFFL)
    End Function

    Public Shared Function Add(ByVal x As Short, ByVal y As Short) As Short
        Return CShort(((CInt(x) + y + 32768) And &HFFFF) - 32768)
    End Function

    Public Shared Function Subtract(ByVal x As Short, ByVal y As Short) As Short
        Return CShort(((CInt(x) - y + 32768) And &HFFFF) - 32768)
    End Function

    Public Shared Function Multiply(ByVal x As Short, ByVal y As Short) As Short
        Return CShort(((CInt(x) * y + 32768) And &HFFFF) - 32768)
    End Function

    <CLSCompliant(False)> Public Shared Function Add(ByVal x As UInteger, ByVal y As UInteger) As UInteger
        Return CUInt((CLng(x) + y) And &HFFFFFFFFL)
    End Function

    <CLSCompliant(False)> Public Shared Function Subtract(ByVal x As UInteger, ByVal y As UInteger) As UInteger
        Return CUInt((CLng(x) - y) And &HFFFFFFFFL)
    End Function

    <CLSCompliant(False)> Public Shared Function Multiply(ByVal x As UInteger, ByVal y As UInteger) As UInteger
        Return CUInt((CULng(x) * y) And &HFFFFFFFFUL)
    End Function

    Public Shared Function Add(ByVal x As Integer, ByVal y As Integer) As Integer
        Return CInt(((CLng(x) + y + 2147483648L) And &HFFFFFFFFL) - 2147483648L)
    End Function

    Public Shared Function Subtract(ByVal x As Integer, ByVal y As Integer) As Integer
        Return CInt(((CLng(x) - y + 2147483648L) And &HFFFFFFFFL) - 2147483648L)
    End Function

    Public Shared Function Multiply(ByVal x As Integer, ByVal y As Integer) As Integer
        Return CInt(((CLng(x) * y + 2147483648L) And &HFFFFFFFFL) - 2147483648L)
    End Function

    <CLSCompliant(False)> Public Shared Function Add(ByVal x As ULong, ByVal y As ULong) As ULong
        ' This test detects a sum above ULong.MaxValue. The wrapped sum x + y - 2^64 is then
        ' computed without any step overflowing; for example, (2^64 - 1) + 2 gives (2^64 - 1) -
        ' (2^64 - 3) - 1 = 1.
        If x > ULong.MaxValue - y Then
            Return x - (ULong.MaxValue - y) - 1UL
        End If
        Return x + y
    End Function

    <CLSCompliant(False)> Public Shared Function Subtract(ByVal x As ULong, ByVal y As ULong) As ULong
        If x >= y Then
            Return x - y
        End If
        ' When y exceeds x, the result is 2^64 - (y - x), reached without overflow. For example, 3
        ' - 5 gives MaxValue - 2 + 1 = 2^64 - 2.
        Return ULong.MaxValue - (y - x) + 1UL
    End Function

    <CLSCompliant(False)> Public Shared Function Multiply(ByVal x As ULong, ByVal y As ULong) As ULong
        ' Splits both operands into 32-bit halves. The low-by-low product fits in 64 bits. Only
        ' the low 32 bits of each cross product survive the shift by 32, and the high-by-high
        ' product lies wholly above bit 63, so it is dropped.
        Dim low As ULong = (x And &HFFFFFFFFUL) * (y And &HFFFFFFFFUL)
        Dim cross As ULong = ((((x >> 32) * (y And &HFFFFFFFFUL)) And &HFFFFFFFFUL) + (((x And &HFFFFFFFFUL) * (y >> 32)) And &HFFFFFFFFUL)) And &HFFFFFFFFUL
        Return Add(low, cross << 32)
    End Function

    Public Shared Function Add(ByVal x As Long, ByVal y As Long) As Long
        ' ToUnsigned and ToSigned copy the same eight bytes between Long and ULong, so the ULong
        ' wrap yields the two's-complement result. For example, -1 maps to 2^64 - 1 and back.
        Return ToSigned(Add(ToUnsigned(x), ToUnsigned(y)))
    End Function

    Public Shared Function Subtract(ByVal x As Long, ByVal y As Long) As Long
        Return ToSigned(Subtract(ToUnsigned(x), ToUnsigned(y)))
    End Function

    Public Shared Function Multiply(ByVal x As Long, ByVal y As Long) As Long
        Return ToSigned(Multiply(ToUnsigned(x), ToUnsigned(y)))
    End Function

    Private Shared Function ToUnsigned(ByVal value As Long) As ULong
        Return BitConverter.ToUInt64(BitConverter.GetBytes(value), 0)
    End Function

    Private Shared Function ToSigned(ByVal value As ULong) As Long
        Return BitConverter.ToInt64(BitConverter.GetBytes(value), 0)
    End Function
End Class
