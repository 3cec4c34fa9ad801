Public Class COTDPBase
    Inherits CNSDPBase

    Private mcolCalculations As New Dictionary(Of String, CCalculationsBase)

    ' The calculation of that type, term and parameters over this series: made on first use, kept after,
    ' and worked out again from the current bars on each call.
    Public Function GetDPCalculation(nType As enuDPCalculationType, nTerm As enuTerm, afParams() As Single) As CCalculationsBase
        Dim sKey As String = CInt(nType) & "|" & CInt(nTerm) & "|" & String.Join(",", If(afParams, New Single() {}))
        Dim oCalc As CCalculationsBase = Nothing
        If Not mcolCalculations.TryGetValue(sKey, oCalc) Then
            oCalc = New CCalculationsBase(nType, nTerm, afParams)
            mcolCalculations.Add(sKey, oCalc)
        End If
        oCalc.Calculate(Me)
        Return oCalc
    End Function

End Class
