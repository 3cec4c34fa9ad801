' Formats user-facing text: TL passes the format through TranslateString, which returns it
' unchanged, expands literal \n and \t, then replaces %1, %2 and so on with the matching
' arguments. Exceptions that FilterNativeException accepts are logged with native stack details.
Option Compare Text
Option Explicit On
Option Strict On

Imports DrasaDex
Imports System.Runtime.InteropServices

Public Module modLocalize

#Region "Module variables"
#End Region

#Region "Translation functions"
	Public Function TL(sFormat As String, ParamArray asArguments() As Object) As String
		Dim sNative As String = String.Empty

		Try

			sFormat = TranslateString(sFormat)
			sFormat = Replace(sFormat, "\n", vbNewLine)
			sFormat = Replace(sFormat, "\t", vbTab)

			' Substituting from last to first means %10 is replaced before %1 could match its
			' first two characters; an empty argument list gives an upper bound of -1, skipping
			' the loop.
			For lIndex As Integer = UBound(asArguments) To 0 Step -1
				If asArguments(lIndex) Is Nothing Then
					' A Nothing argument appears as "(nothing)".
					sFormat = Replace(sFormat, "%" & lIndex + 1, "(nothing)", 1, -1, CompareMethod.Binary)
				Else
					sFormat = Replace(sFormat, "%" & lIndex + 1, asArguments(lIndex).ToString(), 1, -1, CompareMethod.Binary)
				End If
			Next

			TL = sFormat

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

		End Try

	End Function

	Private Function TranslateString(sFormat As String) As String
		Return sFormat
	End Function
#End Region

#Region "Initialization"
	Public Sub InitializeLocalization(sPath As String, sADOCNS As String)
		Dim sNative As String = String.Empty

		Try

		Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNative)
			LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNative, False)

		End Try

	End Sub
#End Region


End Module
