Option Explicit On

Imports DrasaDex
Imports OTVotingEngine2016

' The pair trader's spread: the ratio of the first leg's prices to the second's, over the dates both have
' (within the start and end dates when given).
Public Class CPairTraderModule

  Public Shared Function CreatePairTraderSpreadDp(ByVal oDP1 As CNSDPBase, ByVal oDP2 As CNSDPBase, ByVal sSymbol As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short,
      ByVal fWeight As Single, ByVal fRatioHistoric As Single, ByVal oDPMgr As IOTDPMgr, ByVal bCopy As Boolean, ByVal oSymbol1 As Object, ByVal nDetrendPeriod As Integer, ByVal nRatioMethod As enuSymPairRatioMethod,
      ByVal oSymbol2 As Object, ByVal bUseDetrend As Boolean, ByVal nRatioType As enuPairRatioDateType, ByVal nRatioDays As Integer, ByVal dtStartDate As Date, ByVal dtEndDate As Date, ByVal bEndIsFriday As Boolean) As CDP
    ' The spread is oDP1 divided by oDP2 over the dates both have, with each leg given a
    ' multiplier of 1.
    Dim oSpread As CDP = CDP.CreateSpreadDP(oDP1, oDP2, sSymbol, nSymbolType, nPeriodicity, enuSpreadOperation.DivisionAB, 1, 1, oDPMgr)
    ' An unset date equals Nothing, so the spread is trimmed only when both dates are given and it
    ' has records.
    If dtStartDate = Nothing OrElse dtEndDate = Nothing OrElse oSpread.NumRec = 0 Then Return oSpread
    ' Math.Max keeps a negative result from the search at the first record, and the next line
    ' steps forward when the found record lies before the start date, so the window starts on or
    ' after it.
    Dim nFirst As Integer = Math.Max(0, oSpread.FindRecordByDate(dtStartDate))
    If oSpread.Date(nFirst) < dtStartDate Then nFirst += 1
    Dim nLast As Integer = oSpread.FindRecordByDate(dtEndDate)
    ' If no record falls inside the window, the spread is returned untrimmed.
    If nLast < nFirst Then Return oSpread
    ' For example, nFirst 2 and nLast 6 give 5 records.
    Dim n As Integer = nLast - nFirst + 1
    Dim ad(n - 1) As Date, afO(n - 1) As Single, afH(n - 1) As Single, afL(n - 1) As Single, afC(n - 1) As Single, afV(n - 1) As Single
    For i As Integer = 0 To n - 1
      ad(i) = oSpread.Date(nFirst + i) : afO(i) = oSpread.Open(nFirst + i) : afH(i) = oSpread.High(nFirst + i)
      afL(i) = oSpread.Low(nFirst + i) : afC(i) = oSpread.Close(nFirst + i) : afV(i) = oSpread.Volume(nFirst + i)
    Next
    ' The copied arrays replace the spread's prices, dropping the records outside the window.
    oSpread.SetPriceArr(n, afO, afH, afL, afC, afV, ad, Nothing)
    Return oSpread
  End Function

End Class
