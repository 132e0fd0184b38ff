' Evaluates arithmetic text such as "2*(3+4)" in two passes. InfixToRPN turns the infix string
' into space-separated postfix tokens with a precedence stack. EvaluatePostfix then computes the
' result, using a module-level Stack that it clears on every call. Numbers and letters are kept as
' operands, the characters + - * / ^ ( ) drive the conversion, and any other character, including
' spaces, is dropped.
Option Strict Off
Option Explicit On
Module modCalculator
	''*******************
	'* CalcEvaluate clss
	'* Expression Evaluation in Visual Basic
	'* CalcEvaluate clss converts infix to postfix notation then evaluates a postfix expression
	''*******************
	Private Stack As New Stack
	
	''' <summary>
	''' The function's own return value acts as the top of the stack. A number pushes the old top
	''' onto Stack and becomes the new top; an operator pops the left operand and combines it with
	''' the top. For "3 4 +": 0 is pushed and the top becomes 3; then 3 is pushed and the top
	''' becomes 4; then + pops 3 and leaves 7.
	''' </summary>
	Private Function EvaluatePostfix(ByRef Expression As String) As Double
		Dim i As Short
		Dim ops As Double
		Stack.Clear()
		' The converter can emit two separators in a row, which would give empty tokens; Val("")
		' reads those as 0 and pushes them as operands.
		Expression = Replace(Expression, "  ", " ")
		Dim Exprr As String
		Dim arrStr() As String
        Exprr = Expression
		arrStr = Split(Exprr)
		For i = 0 To UBound(arrStr)
			Select Case arrStr(i)
				Case "+"
					ops = Stack.Pop
					EvaluatePostfix = ops + EvaluatePostfix
				Case "-"
					ops = Stack.Pop
					EvaluatePostfix = ops - EvaluatePostfix
				Case "*"
					ops = Stack.Pop
					EvaluatePostfix = ops * EvaluatePostfix
				Case "/"
					ops = Stack.Pop
					EvaluatePostfix = ops / EvaluatePostfix
				' A backslash token divides as a floating-point "/" does, but InfixToRPN never
				' emits one.
				Case "\"
					ops = Stack.Pop
					EvaluatePostfix = ops / EvaluatePostfix
				Case "^"
					ops = Stack.Pop
					EvaluatePostfix = ops ^ EvaluatePostfix
				Case Else
					Stack.Push(EvaluatePostfix)
					' Val reads only the leading numeric part, so a letter-only token evaluates to
					' 0.
					EvaluatePostfix = Val(arrStr(i))
			End Select
		Next 
	End Function
	
	''' <summary>
	''' Operators wait on rpnStack, whose slot 1 is the bottom, and are emitted by precedence.
	''' "2*(3+4)" becomes "2 3 4 + *", which evaluates to 14.
	''' </summary>
	Private Function InfixToRPN(ByVal infixExpr As String) As String
		Dim rpnStack(100) As Object
		Dim currentChar As String
		Dim separator As Object
		Dim exprptr As Object
		Dim rpnStackptr As Short
		Dim rpnExpr As String = ""
		
		separator = " "
		exprptr = 1
		rpnStackptr = 1
		
		While (exprptr <= Len(infixExpr))
			currentChar = Mid(infixExpr, exprptr, 1)
			' build string; only append to rpnExpr if checking a number or letter
			Select Case currentChar
				Case "0" To "9", ".", "A" To "Z", "a" To "z"
					rpnExpr = rpnExpr & currentChar
				Case "("
					' open paren onto stack
					rpnStack(rpnStackptr) = currentChar
					rpnStackptr = rpnStackptr + 1
				Case ")"
					' pop all items down to first open paren
					While rpnStackptr > 1 And rpnStack(rpnStackptr - 1) <> "("
						rpnExpr = rpnExpr & separator & rpnStack(rpnStackptr - 1)
						rpnStackptr = rpnStackptr - 1
					End While
					' This step discards the "(" that stopped the loop above.
					rpnStackptr = rpnStackptr - 1
				Case "+", "-"
					rpnExpr = rpnExpr & separator
					' + and - are lowest, so they flush every waiting operator down to the nearest
					' "(".
					While rpnStackptr > 1 And rpnStack(rpnStackptr - 1) <> "("
						rpnExpr = rpnExpr & rpnStack(rpnStackptr - 1) & separator
						rpnStackptr = rpnStackptr - 1
					End While
					rpnStack(rpnStackptr) = currentChar
					rpnStackptr = rpnStackptr + 1
				Case "*", "/"
					rpnExpr = rpnExpr & separator
					' * and / flush waiting *, / and ^ but leave + and - below them.
					While rpnStackptr > 1 And (rpnStack(rpnStackptr - 1) = "*" Or rpnStack(rpnStackptr - 1) = "/" Or rpnStack(rpnStackptr - 1) = "^")
						rpnExpr = rpnExpr & rpnStack(rpnStackptr - 1) & separator
						rpnStackptr = rpnStackptr - 1
					End While
					rpnStack(rpnStackptr) = currentChar
					rpnStackptr = rpnStackptr + 1
				Case "^"
					rpnExpr = rpnExpr & separator
					' ^ flushes only an earlier ^, so "2^3^2" is grouped as (2^3)^2.
					While rpnStackptr > 1 And rpnStack(rpnStackptr - 1) = "^"
						rpnExpr = rpnExpr & rpnStack(rpnStackptr - 1) & separator
						rpnStackptr = rpnStackptr - 1
					End While
					rpnStack(rpnStackptr) = currentChar
					rpnStackptr = rpnStackptr + 1
			End Select
			exprptr = exprptr + 1
		End While
		'concat all remaining stack items
		While rpnStackptr > 1
			rpnExpr = rpnExpr & separator & rpnStack(rpnStackptr - 1)
			rpnStackptr = rpnStackptr - 1
		End While
		
		InfixToRPN = rpnExpr
		
	End Function
	
	Public Function CalcEvaluate(Calc As String) As Double
		'OUTPUT:    The answer to the equation
		
		Dim StrPostfix As String
		
		
		'Convert the equation to postfix notation
		StrPostfix = InfixToRPN(Calc)
		'Evaluate the postfix expression
		CalcEvaluate = EvaluatePostfix(StrPostfix)
	End Function
End Module
