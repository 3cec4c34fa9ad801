' Exposes VWAP, VWAP pivot and VWAP band plugin outputs as scripting-language functions that
' return the Single array produced by PluginData. Most indicators come as an overload pair. The
' short form fixes nBoundaryPeriods at 1, and fDeviationFactor at 1 where that slot exists, while
' the long form passes the caller's values. The short call therefore matches the long call with
' those set to 1. Both overloads carry identical attributes and differ only in their parameter
' list. Pivot functions share one indicator name and pick their output with a fixed selector
' argument, whereas band functions take the band number from the caller.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTIndicators2016
Imports Editor

Partial Public Module _modIndicators

    ''' <summary>
    ''' VolumeWeightedAveragePrice(b) sends ("VWAP", True, b, 1), which is exactly what the
    ''' two-argument overload sends when nBoundaryPeriods is 1.
    ''' </summary>
    <CProperty("VWAP", "OTProfitBands2016.CVWAPIndicator", "Plugins", "", "VWAP Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
    Editor.COTLanguageFunctions()> _
    Public Function VolumeWeightedAveragePrice(ByVal nBoundary As Integer) As Single()

        ' Declared before the Try so the When filter and the Catch body share one variable. It
        ' starts empty.
        Dim strNativeStack As String = String.Empty
        Try

            Return PluginData("VWAP", True, nBoundary, 1)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            ' After logging, no Return runs, so the function returns Nothing instead of an array.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' This overload has the same attribute as the one-argument form, so only the extra
    ''' nBoundaryPeriods parameter tells the two apart.
    ''' </summary>
    <CProperty("VWAP", "OTProfitBands2016.CVWAPIndicator", "Plugins", "", "VWAP Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VolumeWeightedAveragePrice(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            Return PluginData("VWAP", True, nBoundary, nBoundaryPeriods)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' The short pivot form inserts 1 for nBoundaryPeriods and 1 in the deviation-factor slot.
    ''' VWAPPivot(b, m, p) therefore sends ("VWAP Pivots", True, b, 1, m, p, 1, 1, 5).
    ''' </summary>
    <CProperty("VWAPPivot", "OTProfitBands2016.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VWAPPivot(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' The value after the deviation slot selects the pivot output: 1 here, 3 in
            ' VWAPHighPivot and 2 in VWAPLowPivot. The final 5 is the same in every VWAP Pivots
            ' call.
            Return PluginData("VWAP Pivots", True, nBoundary, 1, nMethod, nPeriods, 1, 1, 5)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    <CProperty("VWAPPivot", "OTProfitBands2016.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VWAPPivot(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' The caller's fDeviationFactor takes the slot the short overload fills with 1, and
            ' the selector stays 1.
            Return PluginData("VWAP Pivots", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, 1, 5)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Shares the VWAP Pivots indicator with VWAPPivot and VWAPLowPivot. Only the fixed selector
    ''' value 3 makes its output differ.
    ''' </summary>
    <CProperty("VWAPHighPivot", "OTProfitBands2016.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VWAPHighPivot(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            Return PluginData("VWAP Pivots", True, nBoundary, 1, nMethod, nPeriods, 1, 3, 5)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    <CProperty("VWAPHighPivot", "OTProfitBands2016.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VWAPHighPivot(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' For example, VWAPHighPivot(b, 2, m, 14, 1.5) sends ("VWAP Pivots", True, b, 2, m,
            ' 14, 1.5, 3, 5).
            Return PluginData("VWAP Pivots", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, 3, 5)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Same pattern as VWAPHighPivot, with selector 2 in place of 3.
    ''' </summary>
    <CProperty("VWAPLowPivot", "OTProfitBands2016.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VWAPLowPivot(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            Return PluginData("VWAP Pivots", True, nBoundary, 1, nMethod, nPeriods, 1, 2, 5)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    <CProperty("VWAPLowPivot", "OTProfitBands2016.CVWAPPivotsIndicator", "Plugins", "", "VWAP Pivots Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VWAPLowPivot(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' Argument order matches the other long pivot overloads: boundary, boundary periods,
            ' method, periods, deviation factor, selector, then 5.
            Return PluginData("VWAP Pivots", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, 2, 5)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Band functions take the band number from the caller as the last argument. Unlike the pivot
    ''' calls, there is no fixed selector and no trailing 5.
    ''' </summary>
    <CProperty("VWAPLowBand", "OTProfitBands2016.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
 Editor.COTLanguageFunctions()> _
 Public Function VWAPLowBand(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal nBand As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' The short band form sends 1 for nBoundaryPeriods and 1 for the deviation factor.
            ' VWAPLowBand(b, m, p, 2) therefore sends ("VWAP Bands", True, b, 1, m, p, 1, 2).
            Return PluginData("VWAP Bands", True, nBoundary, 1, nMethod, nPeriods, 1, nBand)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    <CProperty("VWAPLowBand", "OTProfitBands2016.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VWAPLowBand(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single, ByVal nBand As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' VWAPLowBand passes True and VWAPHighBand passes False. Both carry the Both attribute
            ' value, so the flag alone separates them in the PluginData call.
            Return PluginData("VWAP Bands", True, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, nBand)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    <CProperty("VWAPHighBand", "OTProfitBands2016.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
Editor.COTLanguageFunctions()> _
Public Function VWAPHighBand(ByVal nBoundary As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal nBand As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' False is the only difference from the matching VWAPLowBand call, since the name and
            ' every other argument are the same.
            Return PluginData("VWAP Bands", False, nBoundary, 1, nMethod, nPeriods, 1, nBand)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    <CProperty("VWAPHighBand", "OTProfitBands2016.CVWAPBandsIndicator", "Plugins", "", "VWAP Bands Indicator", "", Editor.CProperty.enuLongsShorts.Both), _
Editor.COTLanguageFunctions()> _
Public Function VWAPHighBand(ByVal nBoundary As Integer, ByVal nBoundaryPeriods As Integer, ByVal nMethod As Integer, ByVal nPeriods As Integer, ByVal fDeviationFactor As Single, ByVal nBand As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' For example, VWAPHighBand(b, 3, m, 20, 2, 1) sends ("VWAP Bands", False, b, 3, m,
            ' 20, 2, 1).
            Return PluginData("VWAP Bands", False, nBoundary, nBoundaryPeriods, nMethod, nPeriods, fDeviationFactor, nBand)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            ' If the filter rejects the exception, it propagates to the caller. If the filter
            ' accepts it, the fault is logged and Nothing is returned.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

End Module
