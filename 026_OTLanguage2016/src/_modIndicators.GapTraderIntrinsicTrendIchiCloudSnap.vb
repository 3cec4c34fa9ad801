' Exposes plugin-backed indicators to the scripting language as functions: support/resistance
' break, gap trader, intrinsic trend, Ichi cloud, snap analyzer and focused CCI. Every function
' follows one pattern. It packs its numeric arguments, in a fixed order, into a Single array, or
' passes an empty array or Nothing when it has none. It then hands that array, a plugin name
' string and a Boolean flag to PluginData and returns the result. Each call sits in a Try whose
' filter, FilterNativeException, examines the exception before the stack unwinds. Matching
' exceptions are logged through LogError with native detail appended, and the function then
' returns Nothing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports Editor
Imports OTIndicators2016
Imports OTUtility2016

Partial Public Module _modIndicators

    '******************************************************************************
    '* Plugin Calls for the Language
    '*******************************************************************************

    '*******************************************************************************
    '* The Standard Indicators
    '*******************************************************************************
    '* Market Indicator Calls
    '*******************************************************************************

    <CProperty("SRBreak", "OTOTUPatterns1012016.COTUSRBreak")> _
    <COTLanguageFunctions()> _
    Public Function SRBreak(ByVal nPeriods As Integer, ByVal fDivisor As Single) As Single()

        ' Declared outside the Try so the Catch filter and the Catch body can both use it: it is
        ' handed to FilterNativeException, and then appended to the logged stack text under its
        ' own heading.
        Dim sNativeInfo As String = String.Empty
        ' If PluginData throws, the assignment to SRBreak never completes, so after a caught
        ' exception the function returns Nothing instead of an array; callers must allow for that.
        Try
            ' Both arguments go into one Single array in the order periods, divisor. nPeriods
            ' widens from Integer to Single, which is exact only up to 16,777,216. For example,
            ' SRBreak(20, 2.5) sends {20, 2.5}.
            SRBreak = PluginData("SRBreak", True, New Single() {nPeriods, fDivisor})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            ' Reached only when the filter returned True; otherwise the exception passes on to the
            ' caller without being logged. Because a When filter runs before the stack unwinds,
            ' Marshal.GetExceptionPointers in the filter still refers to the exception being
            ' handled. In a VB Catch block, Err.Number and Err.Description reflect that same
            ' exception.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ''' <summary>
    ''' This overload fixes the divisor at 4, so SRBreak(20) sends {20, 4} and behaves exactly like
    ''' SRBreak(20, 4).
    ''' </summary>
    <CProperty("SRBreak", "OTOTUPatterns1012016.COTUSRBreak")> _
    <COTLanguageFunctions()> _
    Public Function SRBreak(ByVal nPeriods As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' The literal 4 is stored as 4.0 in the Single array; changing it changes the divisor
            ' for every script that calls the one-argument form.
            SRBreak = PluginData("SRBreak", True, New Single() {nPeriods, 4})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    '*******************************************************************************
    '* Pattern Trader Gap Indicators
    '*******************************************************************************

    ' Main Indicator Calls
    <CProperty("GAP_DIST", "OTGapTrader2016.CIndicatorGapDistance")> _
    <COTLanguageFunctions()> _
    Public Function GapDistance() As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Takes no inputs, so it sends an empty array rather than Nothing, unlike the snap
            ' analyzer calls. Every gap call passes False as the flag. The name string is the
            ' spaced form, not the GAP_DIST key from the attribute.
            GapDistance = PluginData("Gap Distance", False, New Single() {})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("GAP_SIZE", "OTGapTrader2016.CIndicatorGapSize")> _
    <COTLanguageFunctions()> _
    Public Function GapSize() As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Same call shape as GapDistance: an empty array and the False flag, with only the
            ' plugin name changed.
            GapSize = PluginData("Gap Size", False, New Single() {})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("GAP_FL", "OTGapTrader2016.CIndicatorGapFillLevel")> _
    <COTLanguageFunctions()> _
    Public Function GapFillLevel(ByVal fPartialPercentage As Single) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' The percentage is passed unchanged in the single slot. No range check or scaling is
            ' done here, so 50 and 0.5 reach the plugin as different values.
            GapFillLevel = PluginData("Gap Fill Level", False, New Single() {fPartialPercentage})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("GAP_RNG_UP", "OTGapTrader2016.CIndicatorOpenRangeUpper")> _
    <COTLanguageFunctions()> _
    Public Function GapOpenRangeUpper(ByVal nAfterHour As Integer, ByVal nAfterMin As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Hour and minute travel as two separate Singles rather than as one time value; for
            ' example, (9, 45) sends {9, 45}. Neither is validated here, so a minute value of 75
            ' passes through unchanged.
            GapOpenRangeUpper = PluginData("Open Range Upper", False, New Single() {nAfterHour, nAfterMin})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("GAP_RNG_DOWN", "OTGapTrader2016.CIndicatorOpenRangeLower")> _
    <COTLanguageFunctions()> _
    Public Function GapOpenRangeLower(ByVal nAfterHour As Integer, ByVal nAfterMin As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Same argument layout as GapOpenRangeUpper, differing only in the plugin name, so
            ' keep the two in step when changing parameters.
            GapOpenRangeLower = PluginData("Open Range Lower", False, New Single() {nAfterHour, nAfterMin})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    '*******************************************************************************
    '* Intrinsic Trend Calls
    '*******************************************************************************

    ' Main Indicator Calls
    <CProperty("IT_CENTER", "OTIntrinsicTrend2016.CIntrinsicTrendIndLine")> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrend(ByVal fMajorPivotSense As Single, ByVal fBandwidth As Single) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Uses the same plugin name and three-slot layout as the upper and lower lines, but
            ' sends 0 in the second and third slots; for example, IntrinsicTrend(3, 1.5) sends {3,
            ' 0, 0}. It passes the True flag, as the upper line does.
            IntrinsicTrend = PluginData("Intrinsic Trend Line", True, New Single() {fMajorPivotSense, 0, 0})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IT_UPPER", "OTIntrinsicTrend2016.CIntrinsicTrendIndLine", "Plugins", "", "", "", _
        CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrendUpper(ByVal fMajorPivotSense As Single, ByVal fBandwidth As Single) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' IntrinsicTrendUpper and IntrinsicTrendLower send the identical array {sensitivity,
            ' bandwidth, 0} to the same plugin name. The only difference in the call is the
            ' Boolean flag, True here and False in the lower line, alongside the Longs and Shorts
            ' values in their attributes.
            IntrinsicTrendUpper = PluginData("Intrinsic Trend Line", True, New Single() {fMajorPivotSense, fBandwidth, 0})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IT_LOWER", "OTIntrinsicTrend2016.CIntrinsicTrendIndLine", "Plugins", "", "", "", _
        CProperty.enuLongsShorts.Shorts)> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrendLower(ByVal fMajorPivotSense As Single, ByVal fBandwidth As Single) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' The False flag is all that separates this call from IntrinsicTrendUpper; for
            ' example, (3, 1.5) sends {3, 1.5, 0} in both.
            IntrinsicTrendLower = PluginData("Intrinsic Trend Line", False, New Single() {fMajorPivotSense, fBandwidth, 0})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IT_LENGTH", "OTIntrinsicTrend2016.CIntrinsicTrendIndLength", "Plugins")> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrendLength(ByVal fMajorPivotSense As Single) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Length and smoothness each send a one-element array holding only the pivot
            ' sensitivity, with the True flag; they differ only in plugin name.
            IntrinsicTrendLength = PluginData("Intrinsic Trend Length", True, New Single() {fMajorPivotSense})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IT_SMOOTH", "OTIntrinsicTrend2016.CIntrinsicTrendIndSmoothness", "Plugins")> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrendSmooth(ByVal fMajorPivotSense As Single) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            IntrinsicTrendSmooth = PluginData("Intrinsic Trend Smoothness", True, New Single() {fMajorPivotSense})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    ' Trend Indicator Calls
    <CProperty("IT_QUALITY", "OTIntrinsicTrend2016.CIntrinsicTrendIndTrendQuality", "Plugins")> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrendQuality(ByVal fMajorPivotSense As Single, ByVal fBandwidth As Single, _
                                          ByVal nPeriods As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Three slots in the order sensitivity, bandwidth, periods. For example,
            ' IntrinsicTrendQuality(3, 1.5, 14) sends {3, 1.5, 14}, with the period count
            ' converted to Single.
            IntrinsicTrendQuality = PluginData("Intrinsic Trend Quality", True, _
                New Single() {fMajorPivotSense, fBandwidth, nPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IT_SLOPE", "OTIntrinsicTrend2016.CIntrinsicTrendIndTrendSlope", "Plugins")> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrendSlope(ByVal fMajorPivotSense As Single, ByVal nPeriods As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Slope and strength share the two-element layout {sensitivity, periods} and leave out
            ' the bandwidth slot, so their arrays are shorter than the quality call's; for
            ' example, (3, 14) sends {3, 14}.
            IntrinsicTrendSlope = PluginData("Intrinsic Trend Slope", True, _
                New Single() {fMajorPivotSense, nPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IT_STRENGTH", "OTIntrinsicTrend2016.CIntrinsicTrendIndStrength", "Plugins")> _
    <COTLanguageFunctions()> _
    Public Function IntrinsicTrendStrength(ByVal fMajorPivotSense As Single, ByVal nPeriods As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Identical arguments and flag to IntrinsicTrendSlope; only the plugin name selects a
            ' different result.
            IntrinsicTrendStrength = PluginData("Intrinsic Trend Strength", True, _
                New Single() {fMajorPivotSense, nPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    '*******************************************************************************
    '* Ichi Cloud Calls
    '*******************************************************************************

    ' Main Indicator Calls
    <CProperty("IC_CONV", "OTIchiCloud2016.CConversionLine", "Plugins")> _
    <COTLanguageFunctions()> _
    Public Function ConversionLine(ByVal nPeriods As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Conversion and base lines each take one period count and use the True flag; they
            ' differ only in the plugin name string, for example sending {9} or {26}.
            ConversionLine = PluginData("Ichi Conversion Line", True, New Single() {nPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IC_BASE", "OTIchiCloud2016.CBaseLine", "Plugins")> _
    <COTLanguageFunctions()> _
    Public Function BaseLine(ByVal nPeriods As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            BaseLine = PluginData("Ichi Base Line", True, New Single() {nPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IC_LSA", "OTIchiCloud2016.CIchiCloud", "Plugins", "", "", "", _
       CProperty.enuLongsShorts.Longs)> _
    <COTLanguageFunctions()> _
    Public Function LeadingSpanA(ByVal nConversionPeriods As Integer, ByVal nBasePeriods As Integer, _
                                 ByVal nSpanBPeriods As Integer, ByVal nLeadShift As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Both leading spans call the same "Ichi Cloud" name with the same four-element array,
            ' ordered conversion, base, span B, then lead shift. Only the flag differs: True here,
            ' False for span B. For example, (9, 26, 52, 26) sends {9, 26, 52, 26}, so swapping
            ' two parameters silently changes the meaning.
            LeadingSpanA = PluginData("Ichi Cloud", True, _
                New Single() {nConversionPeriods, nBasePeriods, nSpanBPeriods, nLeadShift})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("IC_LSB", "OTIchiCloud2016.CIchiCloud", "Plugins", "", "", "", _
       CProperty.enuLongsShorts.Shorts)> _
    <COTLanguageFunctions()> _
    Public Function LeadingSpanB(ByVal nConversionPeriods As Integer, ByVal nBasePeriods As Integer, _
                                 ByVal nSpanBPeriods As Integer, ByVal nLeadShift As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' The False flag is the only difference from LeadingSpanA's call; the argument order
            ' must stay the same as there.
            LeadingSpanB = PluginData("Ichi Cloud", False, _
                New Single() {nConversionPeriods, nBasePeriods, nSpanBPeriods, nLeadShift})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    '*******************************************************************************
    '* Snap Analyzer Calls
    '*******************************************************************************

    <CProperty("SSTR", "OTSnapAnalyzer2016.CStrength")> _
    <COTLanguageFunctions()> _
    Public Function SAStrength() As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Passes Nothing for the parameter array rather than an empty array. All five snap
            ' analyzer calls do the same and pass the True flag.
            SAStrength = PluginData("SA Strength", True, Nothing)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("SGSTR", "OTSnapAnalyzer2016.CGroupStrength")> _
    <COTLanguageFunctions()> _
    Public Function SAGroupStrength() As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Same call shape as SAStrength, with only the plugin name changed.
            SAGroupStrength = PluginData("SA Group Strength", True, Nothing)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("SMSTR", "OTSnapAnalyzer2016.CMarketStrength")> _
    <COTLanguageFunctions()> _
    Public Function SAMarketStrength() As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            SAMarketStrength = PluginData("SA Market Strength", True, Nothing)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("SAT", "OTSnapAnalyzer2016.CSATradability")> _
    <COTLanguageFunctions()> _
    Public Function SATradability() As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' No inputs and the True flag, like the other snap analyzer calls; a caught failure
            ' returns Nothing here as well.
            SATradability = PluginData("SA Tradability", True, Nothing)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

    <CProperty("SNAP", "OTSnapAnalyzer2016.CSnapPotential")> _
    <COTLanguageFunctions()> _
    Public Function SnapPotential() As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Last of the snap analyzer calls, with the same shape: Nothing for parameters, the
            ' True flag, and a name string that does not match its SNAP attribute key.
            SnapPotential = PluginData("Snap Potential", True, Nothing)
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function


    '*******************************************************************************
    '* Advanced Cycle Trader Two
    '*******************************************************************************
    '* Indicators
    '*******************************************************************************

    <COTLanguageFunctions()> _
    <CProperty("FCCI", "OTAdvancedCycleTraderTwo2016.CFocusedCCI")> _
    Public Function FCCI(ByVal nMinPeriods As Integer, ByVal nMaxPeriods As Integer) As Single()

        Dim sNativeInfo As String = String.Empty
        Try
            ' Sends the minimum period count, then the maximum. No check is made here that
            ' nMinPeriods is no greater than nMaxPeriods, so a call such as FCCI(30, 10) reaches
            ' the plugin as {30, 10}.
            FCCI = PluginData("Focused CCI", True, New Single() {nMinPeriods, nMaxPeriods})
        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sNativeInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeInfo, False)
        End Try

    End Function

End Module
