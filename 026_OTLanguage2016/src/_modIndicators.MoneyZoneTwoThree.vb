' Exposes Money Zone, volume-at-price and confluence plugin outputs as scripting-language
' functions, each returning the Single array that PluginData produces for a named indicator. Every
' function has the same shape: declare strNativeStack, call PluginData inside a Try, and let an
' exception filter decide whether the fault is logged. Upper and Lower variants share their class
' identifier and argument list. The Boolean flag and the Long or Short attribute value are what
' separate them. The functions keep no shared state and need no call order, so each call stands on
' its own.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTIndicators2016
Imports Editor

Partial Public Module _modIndicators

    ''' <summary>
    ''' The Money Zone functions pass fSize, nUnit and both lookbacks first, in that order, after
    ''' the flag. Upper2 and Lower2 differ only in the True/False flag and in the Long/Short
    ''' attribute value.
    ''' </summary>
    ' MoneyZone_Upper2 stands in _modIndicators.SeasonalityMoneyZone.vb (its repeat here was left out).
    <CProperty("MZ_Lower2", "OTMoneyZoneTwo2016.CMoneyZone", "Plugins", "", "Money Zone 2", "", Editor.CProperty.enuLongsShorts.Short), _
    Editor.COTLanguageFunctions()> _
    Public Function MoneyZone_Lower2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()

        ' strNativeStack is declared before the Try so the When filter and the Catch body see the
        ' same variable. It starts empty, so the logged native section stays empty unless the
        ' filter sets it.
        Dim strNativeStack As String = String.Empty
        Try
            ' Unlike DevelopingVolumeAtPrice2, this call appends a fixed 1 after nBoundary, the
            ' same tail VolumeAtPrice2 uses.
            Return PluginData("Money Zone", False, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            ' The When filter runs before the stack unwinds, which is when
            ' Marshal.GetExceptionPointers can still describe the fault. If the filter returns
            ' False, the exception goes on to the caller unlogged. If it is logged, control leaves
            ' End Try without a Return, so the function returns Nothing and callers must cope with
            ' a missing array.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Takes no boundary and sends only the four sizing and lookback values after the flag, with no
    ''' trailing 1. Its PluginData call is therefore two arguments shorter than VolumeAtPrice2's.
    ''' </summary>
    <CProperty("DVAP2", "OTMoneyZoneTwo2016.CDevelopingVolumeAtPrice", "Plugins", "", "Developing Volume At Price 2", "", Editor.CProperty.enuLongsShorts.Both), _
    Editor.COTLanguageFunctions()> _
    Public Function DevelopingVolumeAtPrice2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' The flag is True although the attribute value is Both, so nothing here pairs this
            ' function with a False counterpart.
            Return PluginData("Developing Volume At Price", True, fSize, nUnit, nLookbackEOD, nLookbackRT)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' For example, VolumeAtPrice2(0.5, u, 20, 5, b) sends ("Volume At Price", True, 0.5, u, 20, 5,
    ''' b, 1) to PluginData.
    ''' </summary>
    <CProperty("VAP2", "OTMoneyZoneTwo2016.CVolumeAtPrice", "Plugins", "", "Volume At Price 2", "", Editor.CProperty.enuLongsShorts.Both), _
  Editor.COTLanguageFunctions()> _
  Public Function VolumeAtPrice2(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries) As Single()

        Dim strNativeStack As String = String.Empty
        Try
            Return PluginData("Volume At Price", True, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, 1)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Extends the Money Zone argument list with five confluence parameters after nBoundary. All
    ''' ten values go across in declaration order, so reordering the parameters changes what the
    ''' plugin receives in each position.
    ''' </summary>
    <CProperty("VL_Conf_Upper", "OTMoneyZoneThree2016.CValueLineConfluence", "Plugins", "", "Value Line Confluence", "", Editor.CProperty.enuLongsShorts.Long), _
   Editor.COTLanguageFunctions()> _
   Public Function ValueLine_Conf_Upper(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try
            ' The True flag pairs with the Long attribute value, and ValueLine_Conf_Lower sends
            ' the same list with False.
            Return PluginData("Value Line Confluence", True, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, _
                                                         nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' The argument list is identical to ValueLine_Conf_Upper apart from the False flag and the
    ''' Short attribute value. Keep the two lists in step whenever either one changes.
    ''' </summary>
    <CProperty("VL_Conf_Lower", "OTMoneyZoneThree2016.CValueLineConfluence", "Plugins", "", "Value Line Confluence", "", Editor.CProperty.enuLongsShorts.Short), _
     Editor.COTLanguageFunctions()> _
    Public Function ValueLine_Conf_Lower(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try
            Return PluginData("Value Line Confluence", False, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, _
                                                         nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' Takes the same ten parameters as the Value Line pair but sends them under a different
    ''' indicator name and class identifier.
    ''' </summary>
    <CProperty("VAP_Conf_Upper", "OTMoneyZoneThree2016.CVolumeAtPriceConfluence", "Plugins", "", "Volume At Price Confluence", "", Editor.CProperty.enuLongsShorts.Long), _
    Editor.COTLanguageFunctions()> _
    Public Function VolumeAtPrice_Conf_Upper(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try
            ' The indicator name passed here is spelled "Volume at Price Confluence", with a
            ' lowercase "at", and VolumeAtPrice_Conf_Lower uses the same spelling.
            Return PluginData("Volume at Price Confluence", True, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, _
                                                         nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

    ''' <summary>
    ''' This is the Short half of the volume-at-price confluence pair. It differs from
    ''' VolumeAtPrice_Conf_Upper only in the False flag.
    ''' </summary>
    <CProperty("VAP_Conf_Lower", "OTMoneyZoneThree2016.CVolumeAtPriceConfluence", "Plugins", "", "Volume At Price Confluence", "", Editor.CProperty.enuLongsShorts.Short), _
    Editor.COTLanguageFunctions()> _
    Public Function VolumeAtPrice_Conf_Lower(ByVal fSize As Single, ByVal nUnit As enuMoneyZoneUnit, ByVal nLookbackEOD As Integer, ByVal nLookbackRT As Integer, ByVal nBoundary As enuMoneyZoneBoundaries, ByVal nATRPeriods As Integer, ByVal nConfluenceLookback As Integer, ByVal fConfluenceBuffer As Single, ByVal nMinConfluence As Integer, ByVal nLevelDuration As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try
            Return PluginData("Volume at Price Confluence", False, fSize, nUnit, nLookbackEOD, nLookbackRT, nBoundary, nATRPeriods, _
                                                         nConfluenceLookback, fConfluenceBuffer, nMinConfluence, nLevelDuration)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            ' As in the other wrappers, a logged fault leaves the function without a Return, so
            ' the caller receives Nothing rather than an array.
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

End Module
