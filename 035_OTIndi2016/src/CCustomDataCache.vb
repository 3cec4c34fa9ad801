Option Explicit On
Option Strict On

Imports DrasaDex

' Series of other symbols on the bars of a main series, fetched once per symbol and main series.
Public Class CCustomDataCache

    Public Enum enuField
        fldOpen
        fldHigh
        fldLow
        fldClose
        fldVolume
    End Enum

    Private ReadOnly mcolData As New Dictionary(Of String, Single())

    ' The field of sSymbol on each bar of oMainDP (its last bar on or before that date); Nothing
    ' when the symbol can't be had through the main series.
    Public Function GetData(oMainDP As CNSDPBase, sSymbol As String, sCountry As String, sExchange As String, nSymbolType As enuSymbolType, nField As enuField) As Single()
        If oMainDP Is Nothing OrElse oMainDP.NumRec = 0 Then Return Nothing
        Dim sKey = String.Join("|", sSymbol, sCountry, sExchange, nField, oMainDP.Symbol, oMainDP.NumRec, oMainDP.Date(oMainDP.NumRec - 1))
        If mcolData.ContainsKey(sKey) Then Return mcolData(sKey)
        Dim oSource = TryCast(oMainDP, INSDP)
        Dim oOther = If(oSource Is Nothing, Nothing, TryCast(oSource.GetDPEx(sSymbol, sCountry, sExchange, nSymbolType, oMainDP.Periodicity, oMainDP.Compression), CNSDPBase))
        If oOther Is Nothing OrElse oOther.NumRec = 0 Then Return Nothing
        Dim af(oMainDP.NumRec - 1) As Single
        For i = 0 To oMainDP.NumRec - 1
            Dim n = oOther.FindRecordByDate(oMainDP.Date(i))
            If n < 0 Then Continue For
            Select Case nField
                Case enuField.fldOpen : af(i) = oOther.Open(n)
                Case enuField.fldHigh : af(i) = oOther.High(n)
                Case enuField.fldLow : af(i) = oOther.Low(n)
                Case enuField.fldVolume : af(i) = oOther.Volume(n)
                Case Else : af(i) = oOther.Close(n)
            End Select
        Next
        mcolData(sKey) = af
        Return af
    End Function

End Class
