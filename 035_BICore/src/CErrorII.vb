Option Strict Off
Option Explicit On

Imports System.Text.RegularExpressions

''' <summary>
''' A keyed error with a severity, numbered message placeholders and optional logging before it is
''' raised.
''' </summary>
Friend Class CErrorII
	
	Public Number As Integer
	Private mstrDescription As String
	Public Source As String
	Public HelpContext As String
	Public HelpFile As String
	
	Public Severity As eSeverity
	Public Key As String
	Private moLogging As CLogging
	
	Public Enum eSeverity
		eUnknown = 0
		eAbort = 1
		eRetryCancel = 2
	End Enum
	
	''' <summary>
	''' Write-only. The text is read back only through DDescription, with the name and placeholders
	''' substituted.
	''' </summary>
	Public WriteOnly Property Description() As String
		Set(ByVal strDescription As String)
			mstrDescription = strDescription
		End Set
	End Property
	
	Public WriteOnly Property Logger() As CLogging
		Set(ByVal Value As CLogging)
			moLogging = Value
		End Set
	End Property
	
	''' <summary>
	''' Placeholders are numbered across the flattened arguments. For example, {"a", {"b","c"}}
	''' fills %1="a", %2="b" and %3="c". The system name is substituted first, so argument values
	''' are not renamed.
	''' </summary>
	Public Function DDescription(Optional ByVal ErrorVariables As Object = Nothing) As String
		
		Dim dwCount As Integer
		Dim dwLoop1 As Integer
		Dim dwLoop2 As Integer

        Dim vDescription As String

        vDescription = mstrDescription

        If gstrSystemName <> "Evdavia" Then
            vDescription = Replace(vDescription, "Evdavia", gstrSystemName)
        End If
		
		'UPGRADE_WARNING: IsNothing has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
		If Not IsNothing(ErrorVariables) Then
			dwCount = 0
			'UPGRADE_WARNING: Couldn't resolve default property of object ErrorVariables(dwLoop1). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			For dwLoop1 = LBound(ErrorVariables) To UBound(ErrorVariables)
				'UPGRADE_WARNING: Could not resolve the default property of object ErrorVariables(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
				If IsArray(ErrorVariables(dwLoop1)) Then 
					'UPGRADE_WARNING: Could not resolve the default property of object ErrorVariables(dwLoop1) . Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
					For dwLoop2 = LBound(ErrorVariables(dwLoop1)) To UBound(ErrorVariables(dwLoop1))
						vDescription = ReplacePlaceholder(vDescription, dwCount + 1, ErrorVariables(dwLoop1)(dwLoop2))
						dwCount = dwCount + 1
					Next dwLoop2
				Else
					vDescription = ReplacePlaceholder(vDescription, dwCount + 1, ErrorVariables(dwLoop1))
					dwCount = dwCount + 1
				End If
			Next dwLoop1
		End If
		DDescription = vDescription
	End Function
	
	''' <summary>
	''' Replaces %n only where it is not followed by another digit, so %1 does not match %10.
	''' </summary>
	Private Function ReplacePlaceholder(ByVal strText As String, ByVal dwNumber As Integer, ByVal strValue As String) As String
		If String.IsNullOrEmpty(strText) Then Return Nothing
		Return Regex.Replace(strText, "%" & dwNumber & "(?!\d)", Function(m As Match) strValue)
	End Function
	
	''' <summary>
	''' The ParamArray is never Nothing. With no arguments it is an empty array, so the placeholder
	''' loop runs zero times.
	''' </summary>
	Public Sub RaiseMe(ParamArray ErrorVariables() As Object)
		
		Dim strText As String
		
		strText = DDescription(ErrorVariables)
		
		' Logging happens only when a Logger has been set. The error is raised either way.
		If Not moLogging Is Nothing Then
			With moLogging
				Call .LogMessage(New String("-"c, 100))
				Call .LogMessage("Error Logged At: " & Now())
				Call .LogMessage(New String("-"c, 100))
				Call .LogMessage("Native Error Number: [" & Number & "]")
				Call .LogMessage("Source Library: [" & Source & "]")
				Call .LogMessage("Error Text: [" & strText & "]")
				Call .LogMessage(vbCrLf)
			End With
		End If
		
		'UPGRADE_WARNING: Err object has been reset to its default property or value. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="92AFBBDB-7B1D-4B0D-8D2B-BFD5F67C1AC1"'
		Err.Raise(Number, Source, strText, HelpFile)
		
	End Sub
End Class
