' Exposes the upper line of a shifted moving average envelope as a scripting-language function by
' forwarding its arguments to PluginData and logging any exception the filter accepts.
Imports System.Runtime.InteropServices
Imports DrasaDex
Imports OTIndicators2016
Imports Editor

Partial Public Module _modIndicators

    <CProperty("HSMA_Upper", "OTHurstCycleTrader2016.CShiftedMA", "Plugins", "", "", "", Editor.CProperty.enuLongsShorts.Long), _
     Editor.COTLanguageFunctions()> _
    Public Function HurstShiftedMA_Upper(ByVal nPeriods As Integer, ByVal fShift As Single, ByVal fOffset As Single, ByVal nInterpolationBars As Integer, ByVal nType As Integer) As Single()

        Dim strNativeStack As String = String.Empty
        Try

            ' The five parameters go across in declaration order after the True flag, then a fixed
            ' -1. If an exception is logged instead, no Return runs and the function yields
            ' Nothing.
            Return PluginData("Shifted Moving Average Envelope", True, nPeriods, fShift, fOffset, nInterpolationBars, nType, -1)
        Catch ex As Exception When _
             modOTError.FilterNativeException(Marshal.GetExceptionPointers(), strNativeStack)
            modOTError.LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & strNativeStack, False)
        End Try

    End Function

End Module
