''' <summary>
''' A class used to perform integer arithmetic where, unlike .Net,
''' the maximum value is allowed to cycle over itself.
''' </summary>
Public Class UncheckedInteger
#Region " Byte Methods "
    ''' <summary>
    ''' Each overload does the operation in the operands' own type and converts the result back with
    ''' CType, so callers get back the type they passed in. The compiler picks the overload from the
    ''' argument types.
    ''' </summary>
    Public Shared Function Add(ByVal x As System.Byte, ByVal y As System.Byte) As System.Byte
        Return CType(x + y, Byte)
    End Function

    Public Shared Function Subtract(ByVal x As System.Byte, ByVal y As System.Byte) As System.Byte
        Return CType(x - y, Byte)
    End Function

    Public Shared Function Multiply(ByVal x As System.Byte, ByVal y As System.Byte) As System.Byte
        Return CType(x * y, Byte)
    End Function
#End Region

#Region " SByte Methods "
    ''' <summary>
    ''' SByte is not part of the Common Language Specification, so these overloads are marked
    ''' CLSCompliant(False) and the rest of the class stays usable from CLS-only languages.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared Function Add(ByVal x As System.SByte, ByVal y As System.SByte) As System.SByte
        Return CType(x + y, SByte)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Subtract(ByVal x As System.SByte, ByVal y As System.SByte) As System.SByte
        Return CType(x - y, SByte)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Multiply(ByVal x As System.SByte, ByVal y As System.SByte) As System.SByte
        Return CType(x * y, SByte)
    End Function
#End Region

#Region " UShort Methods "
    ''' <summary>
    ''' Unsigned types also fall outside the Common Language Specification, hence the same
    ''' CLSCompliant(False) mark here and on the UInteger and ULong overloads.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared Function Add(ByVal x As System.UInt16, ByVal y As System.UInt16) As System.UInt16
        Return CType(x + y, UInt16)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Subtract(ByVal x As System.UInt16, ByVal y As System.UInt16) As System.UInt16
        Return CType(x - y, UInt16)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Multiply(ByVal x As System.UInt16, ByVal y As System.UInt16) As System.UInt16
        Return CType(x * y, UInt16)
    End Function
#End Region

#Region " Short Methods "
    ''' <summary>
    ''' Short overloads need no CLS mark, since Int16 is a CLS-compliant type.
    ''' </summary>
    Public Shared Function Add(ByVal x As System.Int16, ByVal y As System.Int16) As System.Int16
        Return CType(x + y, Int16)
    End Function

    Public Shared Function Subtract(ByVal x As System.Int16, ByVal y As System.Int16) As System.Int16
        Return CType(x - y, Int16)
    End Function

    Public Shared Function Multiply(ByVal x As System.Int16, ByVal y As System.Int16) As System.Int16
        Return CType(x * y, Int16)
    End Function
#End Region

#Region " UInteger Methods "
    <CLSCompliant(False)> _
    Public Shared Function Add(ByVal x As System.UInt32, ByVal y As System.UInt32) As System.UInt32
        Return CType(x + y, UInt32)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Subtract(ByVal x As System.UInt32, ByVal y As System.UInt32) As System.UInt32
        Return CType(x - y, UInt32)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Multiply(ByVal x As System.UInt32, ByVal y As System.UInt32) As System.UInt32
        Return CType(x * y, UInt32)
    End Function
#End Region

#Region " Integer Methods "
    ''' <summary>
    ''' Calls such as Add(1, 2) bind here, because whole-number literals without a suffix are
    ''' Integer in Visual Basic. A Byte passed together with an Integer also widens to this
    ''' overload.
    ''' </summary>
    Public Shared Function Add(ByVal x As System.Int32, ByVal y As System.Int32) As System.Int32
        Return CType(x + y, Int32)
    End Function

    Public Shared Function Subtract(ByVal x As System.Int32, ByVal y As System.Int32) As System.Int32
        Return CType(x - y, Int32)
    End Function

    Public Shared Function Multiply(ByVal x As System.Int32, ByVal y As System.Int32) As System.Int32
        Return CType(x * y, Int32)
    End Function
#End Region

#Region " ULong Methods "
    ''' <summary>
    ''' ULong has no wider built-in integer type, so the operation stays in UInt64 and the CType
    ''' converts to the same type.
    ''' </summary>
    <CLSCompliant(False)> _
    Public Shared Function Add(ByVal x As System.UInt64, ByVal y As System.UInt64) As System.UInt64
        Return CType(x + y, UInt64)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Subtract(ByVal x As System.UInt64, ByVal y As System.UInt64) As System.UInt64
        Return CType(x - y, UInt64)
    End Function

    <CLSCompliant(False)> _
    Public Shared Function Multiply(ByVal x As System.UInt64, ByVal y As System.UInt64) As System.UInt64
        Return CType(x * y, UInt64)
    End Function
#End Region

#Region " Long Methods "
    ''' <summary>
    ''' Long arguments, or an Integer mixed with a Long, resolve to these overloads.
    ''' </summary>
    Public Shared Function Add(ByVal x As System.Int64, ByVal y As System.Int64) As System.Int64
        Return CType(x + y, Int64)
    End Function

    Public Shared Function Subtract(ByVal x As System.Int64, ByVal y As System.Int64) As System.Int64
        Return CType(x - y, Int64)
    End Function

    Public Shared Function Multiply(ByVal x As System.Int64, ByVal y As System.Int64) As System.Int64
        Return CType(x * y, Int64)
    End Function
#End Region

End Class
