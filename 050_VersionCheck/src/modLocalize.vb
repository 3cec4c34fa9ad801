' Formats messages by passing the format string through TranslateString, which returns it
' unchanged, then expanding \n and \t escapes and replacing numbered %n placeholders with the
' arguments. Exceptions that pass modOTError's filter are logged rather than rethrown.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

Public Module modLocalize
	
	Public Function TL(sFormat As String, ParamArray asArguments() As Object) As String
		
		Dim sNativeInfo As String = String.Empty
		
		Try
			Dim lArg As Integer
			
			'Translate the string
			sFormat = TranslateString(sFormat)
			
			'Replace "\n" with newline, \t with tab
			sFormat = Replace(sFormat, "\n", vbCrLf)
			sFormat = Replace(sFormat, "\t", vbTab)
			
			'Replace %n with arguments
			For lArg = UBound(asArguments) To 0 Step -1
				' A Nothing argument is shown as the literal text "(nothing)".
				If asArguments(lArg) Is Nothing Then
					sFormat = Replace(sFormat, "%" & CStr(lArg + 1), "(nothing)", 1, -1, CompareMethod.Binary)
				Else
					sFormat = Replace(sFormat, "%" & CStr(lArg + 1), asArguments(lArg).ToString, 1, -1, CompareMethod.Binary)
				End If
			Next lArg
			
			TL = sFormat
			
		Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
		
	End Function
	
	Private Function TranslateString(sFormat As String) As String
		
		Return sFormat
		
	End Function
	
	Public Sub InitializeLocalization(sPath As String, sADOCNS As String)
		
		Dim sNativeInfo As String = String.Empty
		
		Try
			
		Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
			modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
		
	End Sub
End Module
