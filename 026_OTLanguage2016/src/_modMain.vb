Imports System.Reflection
Imports DrasaDex

' The state a formula runs against: the current symbol's series and the failure flag the
' functions raise when they cannot compute; the formula engine sets the one and reads the other.
<CLSCompliant(False)>
Public Module _modMain

    Public SymbolData As CNSDPBase
    Public gbVBAFailure As Boolean

    Public Sub _SetVBAFailure(ByVal bFailed As Boolean)
        gbVBAFailure = bFailed
    End Sub

    ' The reference symbol's closes on the current symbol's bars (the latest close at or before
    ' each bar's date; zero before its first bar or when the symbol has no data).
    Public Function GetClose(ByVal sSymbol As String) As Single()
        Dim afOut(SymbolData.NumRec - 1) As Single
        Dim oRef As INSDP = SymbolData.GetDPEx(sSymbol)
        If oRef Is Nothing Then Return afOut
        Dim adRef() As Date = oRef.ArrDate, afClose() As Single = oRef.ArrClose, j As Integer = -1
        If adRef Is Nothing OrElse afClose Is Nothing Then Return afOut
        For i = 0 To SymbolData.NumRec - 1
            While j + 1 < Math.Min(adRef.Length, afClose.Length) AndAlso adRef(j + 1) <= SymbolData.Date(i)
                j += 1
            End While
            If j >= 0 Then afOut(i) = afClose(j)
        Next
        Return afOut
    End Function

    Friend Function CopyParamInfo(ByVal aoInfo() As ParameterInfo) As ParameterInfo()
        Return If(aoInfo Is Nothing, Nothing, CType(aoInfo.Clone(), ParameterInfo()))
    End Function

End Module
