' Exposes plugin-backed indicators as functions of the scripting language. Each public function
' carries Editor attributes, hands its arguments unchanged to PluginData, PluginDataSeasonality or
' IndicatorData, and returns the Single array it gets back. The text passed as the first argument,
' plus a Boolean flag for PluginData, is all this code gives those helpers to pick the indicator
' and output. The class name inside the attribute is never passed on. Every function wraps its
' call in the same guarded Try, whose When filter captures native exception details before the
' stack unwinds.
Imports DrasaDex

Imports System.Runtime.InteropServices

Partial Public Module _modIndicators

#Region "Plugin Indicators"

    ''' <summary>
    ''' The eight parameters reach PluginData in declaration order: four ROC periods, then two SMA
    ''' periods, then two Hist periods. Reordering or renaming positions here changes what the
    ''' plugin receives without any compile error, since all eight are Integers.
    ''' </summary>
    <Editor.CProperty("KSTH", "OTPring2016.CIndKnowSureThingHistogram", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function KnowSureThingHistogram(ByVal nROCPeriod1 As Integer, ByVal nROCPeriod2 As Integer, _
                                           ByVal nROCPeriod3 As Integer, ByVal nROCPeriod4 As Integer, _
                                           ByVal nSMAPeriod1 As Integer, ByVal nSMAPeriod2 As Integer, _
                                           ByVal nHistPeriod1 As Integer, ByVal nHistPeriod2 As Integer) As Single()
        ' sNativeExceptionInfo is declared outside the Try so the When filter can fill it and the Catch
        ' body can log it.
        Dim sNativeExceptionInfo As String = String.Empty
        ' Marshal.GetExceptionPointers is called inside the When clause rather than in the Catch
        ' body. It only describes the exception in flight while the filter runs, before the stack
        ' is unwound into the handler.
        Try
            ' The True flag is passed through to PluginData as given. The GMMAD pair below shows
            ' the same plugin name exposed twice with True and with False.
            Return PluginData("Know Sure Thing Histogram", True, nROCPeriod1, _
                              nROCPeriod2, nROCPeriod3, nROCPeriod4, nSMAPeriod1, _
                              nSMAPeriod2, nHistPeriod1, nHistPeriod2)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' This runs only when FilterNativeException returns True. The log entry joins the
            ' managed stack trace with the native details the filter wrote into
            ' sNativeExceptionInfo. No Return follows, so the function ends and the script
            ' receives Nothing. If the filter returns False, this Catch is skipped and the
            ' exception continues to the caller, unlogged by this method.
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' GAMSOscillator takes no arguments, so PluginData receives only the name and the flag and no
    ''' period settings from the script.
    ''' </summary>
    <Editor.CProperty("GAMSOsc", "OTGMMA2016.CGAMSOInd", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function GAMSOscillator() As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("GAMS Oscillator", True)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' The three periods are forwarded in the order declared, so nPeriod1 through nPeriod3 keep
    ''' their positions in the PluginData call.
    ''' </summary>
    <Editor.CProperty("GASep", "OTGMMA2016.CGASepInd", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function GASeparation(ByVal nPeriod1 As Integer, ByVal nPeriod2 As Integer, _
                                 ByVal nPeriod3 As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("GA Separation", True, nPeriod1, nPeriod2, nPeriod3)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' GMMADivergence_Upper and GMMADivergence_Lower pass the same plugin name and differ only in
    ''' the Boolean flag, so any difference in their output comes from that flag. This attribute
    ''' leaves out the trailing arguments that the Lower variant fills in.
    ''' </summary>
    <Editor.CProperty("GMMAD_Upper", "OTGMMA2016.CGMMADInd", "Plugins")>
    <Editor.COTLanguageFunctions()>
    Public Function GMMADivergence_Upper() As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("GMMAD Indicator", True)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' Longs is given here, while every other function in this module that sets this attribute
    ''' value uses Shorts.
    ''' </summary>
    <Editor.CProperty("GMMAD_Lower", "OTGMMA2016.CGMMADInd", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Longs)>
    <Editor.COTLanguageFunctions()>
    Public Function GMMADivergence_Lower() As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' False is the only change from the Upper variant's call; swapping it would make the
            ' two functions return the same thing.
            Return PluginData("GMMAD Indicator", False)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' nPeriod is the single setting the script can pass to this oscillator.
    ''' </summary>
    <Editor.CProperty("GMMAOsc", "OTGMMA2016.CGMMAOscilattor", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function GMMAOscillator(ByVal nPeriod As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("GMMA Oscillator", True, nPeriod)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' GMMA and the first three Darvas functions leave the attribute's category argument empty,
    ''' where the other plugin entries pass Plugins.
    ''' </summary>
    <Editor.CProperty("GMMA", "OTGMMA2016.CGMMAInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function GMMA() As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("GMMA", True)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' fWarningLinePercent is a Single, so a fractional value such as 2.5 reaches the plugin
    ''' without rounding. Each of the five Darvas functions takes only this one value.
    ''' </summary>
    <Editor.CProperty("DarvasNirvana", "OTDBox2016.CDANInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function DarvasNirvana(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("Darvas Box Nirvana", True, fWarningLinePercent)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    <Editor.CProperty("DarvasClassic", "OTDBox2016.CDARInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function DarvasClassic(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("Darvas Box Classic", True, fWarningLinePercent)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' The attribute key DBCSR and the name string below are the only things separating this from
    ''' DarvasClassic; both pass True and the same single argument.
    ''' </summary>
    <Editor.CProperty("DBCSR", "OTDBox2016.CDSRInd", "", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function DarvasClassicSR(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Visual Basic strings have no escape sequences, so the backslash in this name is one
            ' literal character and reaches PluginData exactly as written.
            Return PluginData("Darvas Box Classic Support\Resistance", True, fWarningLinePercent)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' The Resistance and Support variants pass False, where the other three Darvas functions pass
    ''' True. Each also uses its own name rather than the combined Support\Resistance one.
    ''' </summary>
    <Editor.CProperty("DBCR", "OTDBox2016.CDSRIndResistance", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function DarvasBoxClassicResistance(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("Darvas Box Classic Resistance", False, fWarningLinePercent)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    <Editor.CProperty("DBCS", "OTDBox2016.CDSRIndSupport", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function DarvasBoxClassicSupport(ByVal fWarningLinePercent As Single) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("Darvas Box Classic Support", False, fWarningLinePercent)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' FVEOscillator passes False with a single period count. This matches the flag used by the
    ''' Darvas Resistance and Support functions.
    ''' </summary>
    <Editor.CProperty("FVEO", "OTFVE2016.CFVEOscillator", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function FVEOscillator(ByVal nPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("FVE Oscillator", False, nPeriods)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' The four period counts are forwarded in declaration order: CCI, trend, LSMA, then TCCI.
    ''' </summary>
    <Editor.CProperty("WoodiesCCI", "OTWoodiesCCI2016.CWoodiesCCI", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function WoodiesCCI(ByVal nCCIPeriods As Integer, ByVal nTrendPeriods As Integer, ByVal nLSMAPeriods As Integer, _
                               ByVal nTCCIPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("Woodies CCI", False, nCCIPeriods, nTrendPeriods, nLSMAPeriods, nTCCIPeriods)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' FloorPivot uses IndicatorData with a class name instead of PluginData with a display name.
    ''' It passes -1 as a trailing argument after the level. The attribute also differs, with an
    ''' empty class argument, category Indicator and a 0 in its fourth position.
    ''' </summary>
    <Editor.CProperty("FLOOR_PIV", "", "Indicator", "0", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function FloorPivot(ByVal nLevel As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Level 6 is folded into level 0 before the call, so FloorPivot(6) and FloorPivot(0)
            ' return the same data. Every other value, including negatives, passes through
            ' unchanged.
            If nLevel = 6 Then nLevel = 0
            Return IndicatorData("OTIndi2016.CFloorPivot", False, nLevel, -1)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    <Editor.CProperty("FLOOR_PIVD", "", "Indicator", "0", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function FloorPivotDaily(ByVal nLevel As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' This applies the same remapping as FloorPivot, so 6 becomes 0. The only other
            ' difference from FloorPivot is the class name handed to IndicatorData.
            If nLevel = 6 Then nLevel = 0
            Return IndicatorData("OTIndi2016.CFloorPivotDaily", False, nLevel, -1)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' This one-argument overload lets scripts call CamPivot with just a level. It forwards to the
    ''' three-argument overload with both flags False.
    ''' </summary>
    <Editor.CProperty("CamPivot", "OTCamPivot2016.CindCamPivot", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function CamPivot(ByVal nLevel As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The inner overload has its own guarded Try. An exception its filter accepts is
            ' logged there, and Nothing comes back here. Only an exception the inner filter
            ' rejects reaches this filter, which then runs FilterNativeException a second time
            ' with this method's own string.
            Return CamPivot(nLevel, False, False)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' Both CamPivot overloads carry an identical CProperty attribute, key and class name included.
    ''' </summary>
    <Editor.CProperty("CamPivot", "OTCamPivot2016.CindCamPivot", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function CamPivot(ByVal nLevel As Integer, ByVal bShowCurrent As Boolean, _
                             ByVal bShowFirstSecond As Boolean) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' Booleans are forwarded after the Integer level, as Singles are elsewhere, so
            ' PluginData's trailing arguments are not limited to one type.
            Return PluginData("CamPivot", False, nLevel, bShowCurrent, bShowFirstSecond)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' The Long and Short turtle functions have identical parameters and flag, and differ only in
    ''' the plugin name. fStopLevel is the one Single among three Integer periods. The order of the
    ''' two attributes carries no meaning to the compiler.
    ''' </summary>
    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("TTLong", "OTTurtle2016.CLongTurtleInd", "Plugins", "", "Turtle Trade Long Indicator", "", Editor.CProperty.enuLongsShorts.Shorts)>
    Public Function LongTurtleProfit(ByVal nEntryPeriods As Integer, ByVal nExitPeriods As Integer, _
                                     ByVal fStopLevel As Single, ByVal nATRPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The arguments go in declaration order: entry periods, exit periods, stop level, then
            ' ATR periods.
            Return PluginData("Turtle Trade Long Indicator", _
                              False, nEntryPeriods, nExitPeriods, fStopLevel, nATRPeriods)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("TTShort", "OTTurtle2016.CShortTurtleInd", "Plugins", "", "Turtle Trade Short Indicator", "", Editor.CProperty.enuLongsShorts.Shorts)>
    Public Function ShortTurtleProfit(ByVal nEntryPeriods As Integer, ByVal nExitPeriods As Integer, _
                                     ByVal fStopLevel As Single, ByVal nATRPeriods As Integer) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginData("Turtle Trade Short Indicator", _
                              False, nEntryPeriods, nExitPeriods, fStopLevel, nATRPeriods)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

#Region "SEASONALITY"

    ''' <summary>
    ''' The seasonality functions use PluginDataSeasonality, which takes no Boolean flag. They pass
    ''' a year range, the market-relative switch and a reference symbol, in that order.
    ''' </summary>
    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("SEAD", "OTSeasonalityModule2016.CDirectionalSeasonality", "Plugins", "", "Directional Seasonality Indicator", "", Editor.CProperty.enuLongsShorts.Shorts)>
    Public Function SeasonalityDirection(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                                         ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' This method neither checks the order of nYearStart and nYearEnd nor reads sRefSymbol
            ' itself. Both go through as given, and sRefSymbol is forwarded even when
            ' bMarketRelative is False.
            Return PluginDataSeasonality("Seasonality Direction", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' This takes the same four arguments as SeasonalityDirection; only the name string handed to
    ''' PluginDataSeasonality differs.
    ''' </summary>
    <Editor.CProperty("SEAM", "OTSeasonalityModule2016.CMonthlyYield", "Plugins", "", "Monthly Seasonality Indicator", "", Editor.CProperty.enuLongsShorts.Shorts)>
    <Editor.COTLanguageFunctions()>
    Public Function SeasonalityMonthly(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                                       ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginDataSeasonality("Seasonality Monthly", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' This is the quarterly counterpart of SeasonalityMonthly, with an identical signature and
    ''' forwarding; only the name string changes.
    ''' </summary>
    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("SEAQ", "OTSeasonalityModule2016.CQuarterlyYield", "Plugins", "", "Quarterly Seasonality Indicator", "", Editor.CProperty.enuLongsShorts.Shorts)>
    Public Function SeasonalityQuarterly(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                                         ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            Return PluginDataSeasonality("Seasonality Quarterly", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

    ''' <summary>
    ''' Seasonality keeps the same signature as the other three, so a script can switch between them
    ''' by changing only the function name.
    ''' </summary>
    <Editor.COTLanguageFunctions()>
    <Editor.CProperty("SEA", "OTSeasonalityModule2016.CMarketSeasonality", "Plugins", "", "Seasonality", "", Editor.CProperty.enuLongsShorts.Shorts)>
    Public Function Seasonality(ByVal nYearStart As Integer, ByVal nYearEnd As Integer, _
                                ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeExceptionInfo As String = String.Empty
        Try
            ' The name here is plain Seasonality. It must stay distinct from the Direction,
            ' Monthly and Quarterly strings, because the name is all that tells the four calls
            ' apart.
            Return PluginDataSeasonality("Seasonality", nYearStart, nYearEnd, bMarketRelative, sRefSymbol)
        Catch exp As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            LogError(exp, Err.Number, Err.Description, exp.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeExceptionInfo)
        End Try
    End Function

#End Region

#End Region

End Module
