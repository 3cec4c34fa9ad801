' Exposes the seasonality and money-zone indicator plugins as functions of the scripting language,
' each returning a Single array for the current symbol. Every public function carries a CProperty
' tag (short code, plugin class, display name, long/short side) and a COTLanguageFunctions tag.
' Each one forwards its arguments either to PluginData or to one of the private helpers in this
' module, inside the same native-exception filter and logging block. The helpers find a plugin
' class by display name in CLanguageLib.mcolIndicators, create it through gdelCreatePlottable,
' load its parameters slot by slot, and ask it for data against SymbolData. A plugin that is not
' registered or yields no data is flagged through _SetVBAFailure and replaced by a zero series
' sized to SymbolData.NumRec.
Imports VB = Microsoft.VisualBasic
Imports DrasaDex
Imports OTUtility2016
Imports Editor
Imports System.Runtime.InteropServices

Partial Public Module _modIndicators


#Region "Seasonal Correlation"

    ''' <summary>
    ''' Passes the period count and year range to PluginData under the name "Seasonal Correlation",
    ''' in that order after the True flag. The plugin is resolved from that string, not from the
    ''' attribute.
    ''' </summary>
    <CProperty("SEACOR", "OTSeasonalityModule2016.CSeasonalCorrelation", "Plugins", "", "Seasonal Correlation", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function SeasonalityCorrelation(ByVal nPeriods As Integer, ByVal nYearStart As Integer, _
     ByVal nYearEnd As Integer) As Single()
        ' Declared before the Try so the exception filter can be handed it and the handler can
        ' then put its contents into the log text.
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Seasonal Correlation", True, nPeriods, nYearStart, nYearEnd)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' The When filter runs before the stack unwinds, so Marshal.GetExceptionPointers still
            ' sees the exception in flight. If the filter returns False, nothing is caught here
            ' and the exception reaches the caller. After logging, control leaves the Try without
            ' a Return, so the function yields Nothing instead of an array.
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
#End Region
#Region "Seasonality 2.0"

    ''' <summary>
    ''' Builds and runs a seasonality plugin from a year range. Its steps match
    ''' PluginDataSeasonalityTwo, differing only in what fills the first two parameter slots.
    ''' </summary>
    Private Function PluginDataSeasonality(ByVal sIndicatorName As String, ByVal nYearStart As Integer, _
        ByVal nYearEnd As Integer, ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim afLongData() As Single
        Dim afShortData() As Single
        Dim bObtained As Boolean
        Dim bSeparateArrays As Boolean
        Dim afParams() As Single
        Dim nParam As Integer
        ' Slots are 0 start year, 1 end year, 2 market-relative flag, 3 numeric placeholder for
        ' the reference symbol. CInt(True) is -1 in VB, so the negation stores 1 for True and 0
        ' for False. For example, (2010, 2020, True) gives {2010, 2020, 1, 0}.
        afParams = New Single() {nYearStart, nYearEnd, -CInt(bMarketRelative), 0}
        bObtained = True
        ' The lookup is by display name. A name that is not registered skips the plugin entirely
        ' and goes straight to the zero fallback below.
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            Dim sPluginClass As String = CLanguageLib.mcolIndicators.Item(sIndicatorName)
            ' DirectCast throws InvalidCastException if the created object is not a
            ' CIndicatorBase. That exception bypasses the zero fallback and reaches the public
            ' wrapper's exception filter.
            With DirectCast(gdelCreatePlottable(sPluginClass), CIndicatorBase)
                ' The loop is bounded by the plugin's own NumParameters, not by afParams. A plugin
                ' reporting more than four parameters would raise IndexOutOfRangeException, and
                ' fewer would leave the trailing values unused. Slot 3 then gets the reference
                ' symbol as a string after the numeric loop.
                For nParam = 0 To .NumParameters - 1
                    ' Load parameters here as Single
                    .ParameterValue(nParam) = afParams(nParam)
                Next nParam
                ' Setting reference symbol
                .ParameterValueString(3) = sRefSymbol
                ' GetEntryFilterData fills a long and a short array and reports whether they
                ' differ. Only the long array is used; the short array and bSeparateArrays are
                ' dropped. A False result falls through to the fallback.
                If .GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib(), afLongData, afShortData, bSeparateArrays) Then
                    ' CleanData works on the plugin's own array before it is returned, so the
                    ' caller gets the cleaned long data.
                    OTIndi2016.CIndicatorLib.CleanData(afLongData)

                    Return afLongData

                End If
            End With
        End If

        ' Reached when the name is not registered or the plugin returned False. The failure is
        ' signalled before the placeholder series is handed back.
        _SetVBAFailure(True)
        ' ReDim of a Single array sets every element to 0 with upper bound NumRec-1. For example,
        ' 250 records give indices 0 to 249, all zero. With NumRec 0 the bound is -1 and the array
        ' is empty.
        ReDim afLongData(SymbolData.NumRec - 1)
        Return afLongData

    End Function

    ''' <summary>
    ''' Forwards periodicity, lookback, market-relative flag and reference symbol to
    ''' PluginDataSeasonalityTwo under the name "Seasonal Summary". The lookup uses that string, not
    ''' the attribute's display name "Seasonal Summary 2".
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("SEASUM", "OTSeasonalityModuleTwo2016.CSeasonalSummary", "Plugins", "", "Seasonal Summary 2", "", CProperty.enuLongsShorts.Both)> _
    Public Function SeasonalSummary(ByVal nSeasonality As enuSeasonalityPeriodicity, ByVal nSeasonalLookback As Integer, _
                                    ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            ' The enum argument is handed to a Single parameter, so it arrives at the helper as
            ' its underlying numeric value.
            Return PluginDataSeasonalityTwo("Seasonal Summary", nSeasonality, nSeasonalLookback, bMarketRelative, sRefSymbol)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

#End Region
#Region "Seasonality 2"
    ''' <summary>
    ''' Same shape as SeasonalSummary, but the plugin is looked up under "Seasonality Direction 2".
    ''' </summary>
    <CProperty("SEAD2", "OTSeasonalityModuleTwo2016.CDirectionalSeasonalityTwo", "Plugins", "", "Directional Seasonality Indicator 2", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function SeasonalityDirectionTwo(ByVal nSeasonality As enuSeasonalityPeriodicity, ByVal nSeasonalLookback As Integer, _
                                         ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginDataSeasonalityTwo("Seasonality Direction 2", nSeasonality, nSeasonalLookback, bMarketRelative, sRefSymbol)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function
    ''' <summary>
    ''' Takes enuSeasonalityFloatingPeriod rather than enuSeasonalityPeriodicity. It can still share
    ''' PluginDataSeasonalityTwo because that helper accepts the seasonality as a Single.
    ''' </summary>
    <CProperty("SEA2", "OTSeasonalityModuleTwo2016.CMarketSeasonalityTwo", "Plugins", "", "Seasonality Indicator 2", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function SeasonalityTwo(ByVal nSeasonality As enuSeasonalityFloatingPeriod, ByVal nSeasonalLookback As Integer, _
                                   ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginDataSeasonalityTwo("Seasonality 2", nSeasonality, nSeasonalLookback, bMarketRelative, sRefSymbol)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try


    End Function

    ''' <summary>
    ''' Has no market-relative flag or reference symbol, so it uses the three-slot helper instead of
    ''' PluginDataSeasonalityTwo.
    ''' </summary>
    <CProperty("SEACOR2", "OTSeasonalityModuleTwo2016.CSeasonalCorrelationTwo", "Plugins", "", "Seasonal Correlation Indicator 2", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function SeasonalityCorrelationTwo(ByVal nSeasonality As enuSeasonalityFloatingPeriod, _
                            ByVal nSeasonalLookback As Integer, ByVal nCorrelationPeriods As Integer) As Single()
        Dim sNativeInfo As String = String.Empty
        Try
            ' The correlation period count becomes parameter slot 2 in
            ' PluginDataSeasonalCorrelationTwo.
            Return PluginDataSeasonalCorrelationTwo("Seasonal Correlation 2", nSeasonality, nSeasonalLookback, nCorrelationPeriods)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                                          ex.StackTrace & vbCrLf & vbCrLf &
                                                          "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo,
                                                          False)
        End Try

    End Function

    ''' <summary>
    ''' Shared by SeasonalSummary, SeasonalityDirectionTwo and SeasonalityTwo. It fills the first
    ''' slot with the seasonality and the second with the lookback, then follows the same lookup,
    ''' load, fetch and fallback steps as PluginDataSeasonality.
    ''' </summary>
    Private Function PluginDataSeasonalityTwo(ByVal sIndicatorName As String, ByVal nSeasonality As Single, ByVal nSeasonalLookback As Integer, _
                                      ByVal bMarketRelative As Boolean, ByVal sRefSymbol As String) As Single()
        Dim afShortData() As Single
        Dim afLongData() As Single
        Dim bSeparateArrays As Boolean
        Dim afParams() As Single
        Dim nParam As Integer
        ' For example, a lookback of 10 with bMarketRelative False gives {seasonality, 10, 0, 0}.
        ' Slot 3 stays 0 numerically and also receives sRefSymbol as a string after the loop.
        afParams = New Single() {nSeasonality, nSeasonalLookback, -CInt(bMarketRelative), 0}
        Dim bObtained As Boolean = True
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            Dim sPluginClass As String = CLanguageLib.mcolIndicators.Item(sIndicatorName)
            ' Same cast rule as above: a class that is not a CIndicatorBase throws here and is
            ' handled by the caller's filter, not by the fallback.
            With DirectCast(gdelCreatePlottable(sPluginClass), CIndicatorBase)
                For nParam = 0 To .NumParameters - 1
                    ' Load parameters here as Single
                    .ParameterValue(nParam) = afParams(nParam)
                Next nParam
                ' Setting reference symbol
                .ParameterValueString(3) = sRefSymbol
                ' Only the long array is kept. A False result leads to the failure flag and the
                ' zero series.
                If .GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib(), afLongData, afShortData, bSeparateArrays) Then
                    OTIndi2016.CIndicatorLib.CleanData(afLongData)

                    Return afLongData

                End If
            End With
        End If

        ' Covers both an unknown indicator name and a plugin that declined to produce data.
        _SetVBAFailure(True)
        ' Yields NumRec zeros so callers receive an array the length of the symbol data rather
        ' than Nothing.
        ReDim afLongData(SymbolData.NumRec - 1)
        Return afLongData

    End Function

    ''' <summary>
    ''' Differs from PluginDataSeasonalityTwo in two ways: it has no string parameter, and it fills
    ''' only three numeric slots.
    ''' </summary>
    Private Function PluginDataSeasonalCorrelationTwo(ByVal sIndicatorName As String, ByVal nSeasonality As enuSeasonalityFloatingPeriod, ByVal nSeasonalLookback As Integer, ByVal nCorrelationPeriods As Integer) As Single()
        Dim afShortData() As Single
        Dim afLongData() As Single
        Dim bSeparateArrays As Boolean
        Dim afParams() As Single
        Dim nParam As Integer
        ' CInt turns the enum into its underlying integer, which widens to Single in the array.
        ' With only three entries, a plugin reporting more than three parameters would raise
        ' IndexOutOfRangeException in the loop below.
        afParams = New Single() {CInt(nSeasonality), nSeasonalLookback, nCorrelationPeriods}
        Dim bObtained As Boolean = True
        ' Unregistered names take the same zero fallback as the other helpers.
        If CLanguageLib.mcolIndicators.Contains(sIndicatorName) Then
            Dim sPluginClass As String = CLanguageLib.mcolIndicators.Item(sIndicatorName)
            With DirectCast(gdelCreatePlottable(sPluginClass), CIndicatorBase)
                For nParam = 0 To .NumParameters - 1
                    ' Load parameters here as Single
                    .ParameterValue(nParam) = afParams(nParam)
                Next nParam

                ' No reference symbol is set before fetching, unlike the other two helpers.
                If .GetEntryFilterData(SymbolData, New OTIndi2016.CIndicatorLib(), afLongData, afShortData, bSeparateArrays) Then
                    OTIndi2016.CIndicatorLib.CleanData(afLongData)

                    Return afLongData

                End If
            End With
        End If

        ' Failure path identical to the other helpers: flag, then a zero array of NumRec elements.
        _SetVBAFailure(True)
        ReDim afLongData(SymbolData.NumRec - 1)
        Return afLongData

    End Function


#End Region

#Region "Money Zone"
    ''' <summary>
    ''' Passes size, unit and the two lookbacks to PluginData with True. Unlike ValueLine, MoneyZone
    ''' and VolumeAtPrice, it does not append a trailing 1.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("DVL", "OTMoneyZone2016.CDevelopingValueLine", "Plugins", "", "Developing Value Line Indicator", "", CProperty.enuLongsShorts.Both)> _
    Public Function DevelopingValueLine(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
            ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Developing Value Line", True, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Same arguments as DevelopingValueLine, plus a trailing 1 after nLookbackRT.
    ''' </summary>
    <CProperty("VL", "OTMoneyZone2016.CValueLine", "Plugins", "", "Value Line", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function ValueLine(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
              ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Value Line", True, fSize, nUnit, nLookbackEOD, nLookbackRT, 1)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Shares its plugin class and name string with DevelopingMoneyZone_Lower. The pair differ only
    ''' in the Boolean passed to PluginData (True here) and the Long side in the attribute.
    ''' </summary>
    <CProperty("DMZ_Upper", "OTMoneyZone2016.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone", "", CProperty.enuLongsShorts.Long)> _
    <COTLanguageFunctions()> _
    Public Function DevelopingMoneyZone_Upper(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
           ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Developing Money Zone", True, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Counterpart of DevelopingMoneyZone_Upper: passes False and is tagged Short.
    ''' </summary>
    <CProperty("DMZ_Lower", "OTMoneyZone2016.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone", "", CProperty.enuLongsShorts.Short)> _
    <COTLanguageFunctions()> _
    Public Function DevelopingMoneyZone_Lower(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
           ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Developing Money Zone", False, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Upper half of the Money Zone pair: passes True with a trailing 1 and is tagged Long.
    ''' </summary>
    <CProperty("MZ_Upper", "OTMoneyZone2016.CMoneyZone", "Plugins", "", "Money Zone", "", CProperty.enuLongsShorts.Long)> _
    <COTLanguageFunctions()> _
    Public Function MoneyZone_Upper(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
          ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Money Zone", True, fSize, nUnit, nLookbackEOD, nLookbackRT, 1)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Lower half of the Money Zone pair: passes False with the same trailing 1 and is tagged
    ''' Short.
    ''' </summary>
    <CProperty("MZ_Lower", "OTMoneyZone2016.CMoneyZone", "Plugins", "", "Money Zone", "", CProperty.enuLongsShorts.Short)> _
    <COTLanguageFunctions()> _
    Public Function MoneyZone_Lower(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
         ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Money Zone", False, fSize, nUnit, nLookbackEOD, nLookbackRT, 1)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Follows the developing pattern: four values after True and no trailing 1.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("DVAP", "OTMoneyZone2016.CDevelopingVolumeAtPrice", "Plugins", "", "Developing Volume At Price", "", CProperty.enuLongsShorts.Both)> _
    Public Function DevelopingVolumeAtPrice(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
       ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Developing Volume At Price", True, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Same as DevelopingVolumeAtPrice, plus the trailing 1 used by the non-developing variants.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("VAP", "OTMoneyZone2016.CVolumeAtPrice", "Plugins", "", "Volume At Price", "", CProperty.enuLongsShorts.Both)> _
    Public Function VolumeAtPrice(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
       ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Volume At Price", True, fSize, nUnit, nLookbackEOD, nLookbackRT, 1)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function

#End Region

#Region "Money Zone Two"
    ''' <summary>
    ''' Sends the same name string and arguments to PluginData as DevelopingValueLine. Only the
    ''' attribute's plugin class differs.
    ''' </summary>
    <CProperty("DVL2", "OTMoneyZoneTwo2016.CDevelopingValueLine", "Plugins", "", "Developing Value Line Indicator", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function DevelopingValueLine2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
            ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Developing Value Line", True, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' nBoundary is inserted before the trailing 1. PluginData therefore receives five values after
    ''' the Boolean here, against four for ValueLine.
    ''' </summary>
    <CProperty("VL2", "OTMoneyZoneTwo2016.CValueLine", "Plugins", "", "Value Line 2", "", CProperty.enuLongsShorts.Both)> _
    <COTLanguageFunctions()> _
    Public Function ValueLine2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
              ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()
        ' Added nBoundary
        Dim sNativeInfo As String = String.Empty
        Try
            ' The argument order matters: the boundary comes after nLookbackRT and before the 1.
            Return PluginData("Value Line", True, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Same call as DevelopingMoneyZone_Upper; only the attribute's plugin class and display name
    ''' differ.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("DMZ_Upper2", "OTMoneyZoneTwo2016.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone 2", "", CProperty.enuLongsShorts.Long)> _
    Public Function DevelopingMoneyZone_Upper2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
           ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Developing Money Zone", True, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Same call as DevelopingMoneyZone_Lower, with False for the lower side. Only the attribute
    ''' differs.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("DMZ_Lower2", "OTMoneyZoneTwo2016.CDevelopingMoneyZone", "Plugins", "", "Developing Money Zone 2", "", CProperty.enuLongsShorts.Short)> _
    Public Function DevelopingMoneyZone_Lower2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
       ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()


        Dim sNativeInfo As String = String.Empty
        Try
            Return PluginData("Developing Money Zone", False, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function
    ''' <summary>
    ''' Like MoneyZone_Upper, but nBoundary is placed before the trailing 1, matching the order in
    ''' ValueLine2.
    ''' </summary>
    <COTLanguageFunctions()> _
    <CProperty("MZ_Upper2", "OTMoneyZoneTwo2016.CMoneyZone", "Plugins", "", "Money Zone 2", "", CProperty.enuLongsShorts.Long)> _
    Public Function MoneyZone_Upper2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, _
          ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()
        ' Added Boundary
        Dim sNativeInfo As String = String.Empty
        Try
            ' Passes True as MoneyZone_Upper does, so it follows the same upper-side path in
            ' PluginData, with the extra boundary value.
            Return PluginData("Money Zone", True, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1)
        Catch ex As Exception When modOTError.FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            modOTError.LogError(ex, Err.Number, Err.Description,
                                         ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try
    End Function


#End Region

End Module
