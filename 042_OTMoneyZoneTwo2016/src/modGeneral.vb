''' <summary>
''' Holds a trace file name, a shared mouse interface field and a helper. The helper builds a
''' CMoneyZone, loads its parameters from the caller's array, and asks it for the high and low
''' levels at an entry record, which come back through the ByRef arrays.
''' </summary>
Module modGeneral
	Public Const VBTRACETXTFILE As String = "MoneyZone2.txt"

    Friend goMouse As DrasaDex.INSMouse

	Friend Function GetMZLevels(ByVal oDp As DrasaDex.CNSDPBase,
                         ByVal oIndicators As DrasaDex.CIndicatorLibBase,
                         ByVal bPlot As Boolean,
                         ByVal oPlot As DrasaDex.CSystemPlotBase,
                         ByVal nEntryRec As Integer, afParams() As Single,
                         ByRef afMZHigh() As Single,
                         ByRef afMZLow() As Single) As Boolean

		Dim oMZ As New CMoneyZone()

		If oMZ Is Nothing Then
			GetMZLevels = False
			Exit Function
		End If

		' Parameters 0 to 3 copy afParams(0) to afParams(3) directly, so afParams needs at least
		' seven elements because index 6 is read below.
		For nIndex As Integer = 0 To 3
			oMZ.ParameterValue(nIndex) = afParams(nIndex)
		Next

		' non entry settings
		oMZ.ParameterValue(oMZ.NumParameters - 1) = 100
		' Slot 4 takes afParams(6), so afParams(4) and afParams(5) are skipped; this runs after
		' the last-slot write, so it wins if the two slots coincide.
		oMZ.ParameterValue(4) = afParams(6)

		Dim bStalled As Boolean

		If oMZ.GetEntryFilterDataWithStartRec(oDp, nEntryRec, oIndicators, afMZHigh, afMZLow, bStalled) = False Then
			GetMZLevels = False
			Exit Function
		End If

		oMZ = Nothing

		' True only when GetEntryFilterDataWithStartRec returned True.
		GetMZLevels = True


	End Function

End Module
