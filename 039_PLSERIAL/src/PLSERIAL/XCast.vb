' Casting helpers for PLLIB browsable objects; CanCastToIDescribeMyChildren reports whether an
' IBrowsable also implements IDescribeMyChildren.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace PLSERIAL
Module XCast
	
	Function XNewObject(ByVal CLASSID As String) As Object
	End Function
	
	Function CastToRealType(ByRef oBrowse As PLLIB.IBrowsable) As Object
	End Function
	
	Function CanCastToIDescribeMyChildren(ByRef O As PLLIB.IBrowsable)
		CanCastToIDescribeMyChildren = TypeOf O Is PLLIB.IDescribeMyChildren
	End Function
End Module
End Namespace
