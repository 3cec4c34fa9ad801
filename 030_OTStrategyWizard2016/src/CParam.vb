''' <summary>
''' Holds one optimization dimension: a backslash-separated name path, a numeric range with an
''' increment, custom values, a stepping method, a multiplier, a fixed value, and a flag marking the
''' timeframe dimension. FullName and ShortName build display text from the path, and NumSteps
''' counts increments across the range. Clone copies every field, and Load and Save persist the same
''' fields under a caller-given key prefix within one INI section. Each method logs any exception
''' that passes the native-exception filter and does not rethrow it, so a function then returns its
''' default value.
''' </summary>
Public Class CParam
	''' <summary>
	''' Starts as an empty array rather than Nothing, so the Length checks in the name methods work
	''' before Load runs.
	''' </summary>
	Public asParam() As String = {}
	Public nType As DrasaDex.enuFieldType
	Public fMin As Single
	Public fMax As Single
	Public fIncrement As Single
	Public sCustomValues As String
	Public bTimeframe As Boolean 'Is this dimension the timeframe (Used by MTSW)
	Public nMethod As enuOptimizationMethod	'Method used to step the parameters
	Public nMultiplier As Integer			'Number of pips per step
	Public fValue As Single					'for  obtimization method = used in fixed value


	Public Function FullName() As String
		Dim sNativeInfo As String = String.Empty
		Try
			Dim s() As String

			If bTimeframe = True Then
				FullName = "Timeframe"
				Exit Function
			End If

			' Drops the first path element: ReDim to Length-2 gives Length-1 slots, filled from
			' index 1, so {"A","B","C"} becomes "B\C", and a single element yields "".
			ReDim s(asParam.Length - 2)
			Array.Copy(asParam, 1, s, 0, asParam.Length - 1)
			FullName = String.Join("\", s)
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	Public Function ShortName() As String
		Dim sNativeInfo As String = String.Empty
		Try
			If bTimeframe = True Then
				ShortName = "Timeframe"
				Exit Function
			End If

			' Keeps at most the last two path elements, so {"A","B","C"} gives "B\C", {"A"} gives
			' "A", and an empty path gives "".
			If asParam.Length >= 2 Then
				ShortName = asParam(asParam.Length - 2) & "\" & asParam(asParam.Length - 1)
				Exit Function
			ElseIf asParam.Length >= 1 Then
				ShortName = asParam(asParam.Length - 1)
				Exit Function
			End If
			ShortName = ""
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	Public Function Clone() As CParam
		Dim sNativeInfo As String = String.Empty
		Try
			Dim oCopy As New CParam
			oCopy.fMin = fMin
			oCopy.fMax = fMax
			oCopy.fIncrement = fIncrement
			oCopy.sCustomValues = sCustomValues
			oCopy.nType = nType
			' Array.Clone gives the copy its own array, so replacing an element in one path does
			' not alter the other.
			oCopy.asParam = asParam.Clone
			oCopy.fValue = fValue
			oCopy.nMultiplier = nMultiplier
			oCopy.bTimeframe = bTimeframe
			oCopy.nMethod = nMethod
			Return oCopy
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function

	Public Function NumSteps() As Long
		Dim sNativeInfo As String = String.Empty
		Try
			' A zero increment would make the division below meaningless, so it reports no steps
			' instead.
			If fIncrement = 0 Then
				NumSteps = 0
				Exit Function
			End If
			' The small offset absorbs Single rounding before Fix truncates. With min 1, max 2 and
			' increment 0.1, a quotient of 9.9999995 becomes just over 10 and yields 10 rather
			' than 9.
			NumSteps = Fix(0.00001 + (fMax - fMin) / fIncrement)
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Function


	Public Sub Load(ByVal oIni As OTUtility2016.CIni, ByVal sSection As String, ByVal sItemPrefix As String)
		Dim sNativeInfo As String = String.Empty
		Try
			' The path is stored as one joined string and split back here. A missing key gives "",
			' which splits into a single empty element.
			asParam = oIni.LoadData(sSection, sItemPrefix & " Name", "").Split("\"c)
			' Each remaining field passes its current value as the default, so keys absent from
			' the section leave that field unchanged.
			fMin = oIni.LoadData(sSection, sItemPrefix & " Min", fMin)
			fMax = oIni.LoadData(sSection, sItemPrefix & " Max", fMax)
			fIncrement = oIni.LoadData(sSection, sItemPrefix & " Increment", fIncrement)
			sCustomValues = oIni.LoadData(sSection, sItemPrefix & " CustomValues", sCustomValues)
			nType = oIni.LoadData(sSection, sItemPrefix & " Type", nType)
			nMultiplier = oIni.LoadData(sSection, sItemPrefix & " Multiplier", nMultiplier)
			fValue = oIni.LoadData(sSection, sItemPrefix & " Value", fValue)
			bTimeframe = oIni.LoadData(sSection, sItemPrefix & " Timeframe", bTimeframe)
			nMethod = oIni.LoadData(sSection, sItemPrefix & " Method", nMethod)
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

	Public Sub Save(ByVal oIni As OTUtility2016.CIni, ByVal sSection As String, ByVal sItemPrefix As String)
		Dim sNativeInfo As String = String.Empty
		Try
			' Writes the same key suffixes that Load reads, and the prefix lets several parameters
			' share one section.
			oIni.SaveData(sSection, sItemPrefix & " Name", Join(asParam, "\"))
			oIni.SaveData(sSection, sItemPrefix & " Min", fMin)
			oIni.SaveData(sSection, sItemPrefix & " Max", fMax)
			oIni.SaveData(sSection, sItemPrefix & " Increment", fIncrement)
			oIni.SaveData(sSection, sItemPrefix & " CustomValues", sCustomValues)
			oIni.SaveData(sSection, sItemPrefix & " Type", nType)
			oIni.SaveData(sSection, sItemPrefix & " Multiplier", nMultiplier)
			oIni.SaveData(sSection, sItemPrefix & " Value", fValue)
			oIni.SaveData(sSection, sItemPrefix & " Timeframe", bTimeframe)
			oIni.SaveData(sSection, sItemPrefix & " Method", nMethod)
		Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeInfo)
			DrasaDex.modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
		End Try
	End Sub

End Class
