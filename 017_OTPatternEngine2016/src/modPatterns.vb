Option Strict Off
Option Explicit On

' The pattern statistics of 015's analysis.
Public Module modPatterns

    ' The pattern screen: runs the patterns over the symbol's bars, which records for each pattern the
    ' last bar it saw and when it ran.
    Public Sub UpdatePSStats(ByVal oDP As COTDPBase, ByVal dStartDate As Date, ByVal oTP As INSTradePeriodPC)
        If goPatternMgr IsNot Nothing AndAlso oDP IsNot Nothing Then goPatternMgr.FindPatterns(oDP)
    End Sub

    ' The symbol's row (made by 015) in the profile's PatternStats<power> table takes the latest
    ' pattern that passes the power, as of the last bar.
    Public Sub UpdatePatternStats(ByVal oDP As COTDPBase, ByVal oPatternInfo As CPatternInfo, ByVal nStr As enuPatternPower)
        Dim qd As dao.QueryDef
        If oPatternInfo Is Nothing Then oPatternInfo = New CPatternInfo(Nothing)
        qd = OTUtility2016.modUtilityMain.goGlobals.gdbProfile.CreateQueryDef("", _
            "PARAMETERS parPNAME Text, parPAT Text, parSTR Long, parPD Long, parPBARS Long, parDATE DateTime, parSYM Text, parCTRY Text, parEXCH Text, parTYPE Long, parPER Long, parCOMP Long; " & _
            "UPDATE [PatternStats" & CStr(nStr) & "] SET [PName] = parPNAME, [PAT] = parPAT, [STR] = parSTR, [PD] = parPD, [Pbars] = parPBARS, [Date] = parDATE " & _
            "WHERE [Symbol] = parSYM AND [Country] = parCTRY AND [Exchange] = parEXCH AND [SymbolType] = parTYPE AND [Periodicity] = parPER AND [Compression] = parCOMP")
        qd.Parameters("parPNAME").Value = oPatternInfo.FinalPattern(nStr)
        qd.Parameters("parPAT").Value = oPatternInfo.FinalShortName(nStr)
        qd.Parameters("parSTR").Value = oPatternInfo.FinalStrength(nStr)
        qd.Parameters("parPD").Value = oPatternInfo.FinalDirection(nStr)
        qd.Parameters("parPBARS").Value = oPatternInfo.FinalBarsAgo(nStr)
        qd.Parameters("parDATE").Value = If(oDP.NumRec > 0, oDP.Date(oDP.NumRec - 1), Nothing)
        qd.Parameters("parSYM").Value = oDP.Symbol
        qd.Parameters("parCTRY").Value = oDP.Country
        qd.Parameters("parEXCH").Value = oDP.Exchange
        qd.Parameters("parTYPE").Value = oDP.SymbolType
        qd.Parameters("parPER").Value = oDP.Periodicity
        qd.Parameters("parCOMP").Value = oDP.Compression
        qd.Execute(dao.RecordsetOptionEnum.dbFailOnError)
    End Sub

End Module
