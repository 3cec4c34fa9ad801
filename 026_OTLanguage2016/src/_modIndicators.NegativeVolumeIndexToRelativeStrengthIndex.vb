' Exposes a set of technical indicators as script-language functions, each built from two
' overloads that share one pattern. The overload without price arrays reads the current symbol's
' series from SymbolData and forwards them, unchanged, to the overload that takes arrays. That
' overload calls the matching moIndicators routine from bar 0 over as many bars as its first array
' holds, and runs CIndicatorLib.CleanData on a successful result. When the routine returns False,
' the failure is flagged through _SetVBAFailure and a zero-filled array of the input's length is
' returned instead. Exceptions accepted by FilterNativeException are logged, and the function then
' returns Nothing because its result was never assigned.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports DrasaDex
Imports OTIndi2016
Imports Editor

Partial Public Module _modIndicators

  ''' <summary>
  ''' Negative volume index over caller-supplied close and volume arrays; the result has one value
  ''' per close bar.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("NVI", "OTIndi2016.CNegVolIndex", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function NegativeVolumeIndex(ByVal afClose() As Single, _
                              ByVal afVolume() As Single) As Single()
    ' Declared before the Try so the Catch filter can hand it to FilterNativeException; whatever
    ' text it holds afterwards is appended to the logged stack trace.
    Dim sTrace As String = String.Empty
    ' Left unallocated here; the indicator routine receives it and supplies the series, and the
    ' failure branch re-dimensions it so a caller never gets an unallocated array on a reported
    ' failure.
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      ' Zero makes the routine start at the first element of every input array.
      Dim nStartBar As Integer = 0


      ' Only the close array sets the bar count, so the volume array must hold at least as many
      ' elements for the routine to read every bar.
      nBars = afClose.Length

      ' The routine returns True when it produced a series; any other result takes the failure
      ' branch.
      If moIndicators.indNegVolumeIndex(nStartBar, nBars, afClose, afVolume, afResult) = True Then
        ' A False from CleanData only raises the failure flag; the array is still returned in
        ' whatever state CleanData left it.
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        ' Flag the failure first, then replace the output so the caller still gets an array of the
        ' expected length.
        _SetVBAFailure(True)
        ' ReDim without Preserve discards any partial output and allocates zeros; for 5 close
        ' bars, afResult(4) gives indexes 0 to 4, all 0.
        ReDim afResult(afClose.Length - 1)
      End If

      ' Assigning to the function name sets the return value; if an exception escapes before this
      ' line, the function returns Nothing.
      NegativeVolumeIndex = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      ' The managed stack and the native trace are joined under a fixed header, so one log entry
      ' holds both views of the fault.
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Uses the current symbol's close and volume series, so scripts can call OBV without passing
  ''' arrays.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("OBV", "OTIndi2016.COnBalanceVolume", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function OnBalanceVolume() As Single()
    Dim sTrace As String = String.Empty

    Try

      ' With two array arguments, overload resolution picks the array version below, which
      ' performs the actual calculation, cleanup and failure handling.
      OnBalanceVolume = OnBalanceVolume(SymbolData.ArrClose, SymbolData.ArrVolume)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' On-balance volume over caller-supplied arrays; it follows the same path as
  ''' NegativeVolumeIndex, with the close length setting the bar count.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("OBV", "OTIndi2016.COnBalanceVolume", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function OnBalanceVolume(ByVal afClose() As Single, _
                                  ByVal afVolume() As Single) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afClose.Length

      ' On success the series is cleaned; on a False return, the zero-filled array below stands
      ' in.
      If moIndicators.indOnBalanceVol(nStartBar, nBars, afClose, afVolume, afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ' The fallback length matches the close array, so the output lines up with the input bars
        ' even on failure.
        ReDim afResult(afClose.Length - 1)
      End If

      OnBalanceVolume = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' The step and maximum values are passed through untouched; this wrapper only supplies the
  ''' current symbol's high, low and close series.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("SAR", "OTIndi2016.CParabolicSAR", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function ParabolicSAR(ByVal fSARStep As Single,
                               ByVal fSARMax As Single) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' The three SymbolData series must be in this order (high, low, close) to match the array
      ' overload's parameters.
      ParabolicSAR = ParabolicSAR(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, fSARStep, fSARMax)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Parabolic SAR over caller-supplied high, low and close arrays, with step and maximum forwarded
  ''' to indParabolicSAR.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("SAR", "OTIndi2016.CParabolicSAR", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function ParabolicSAR(ByVal afHigh() As Single, _
                               ByVal afLow() As Single, _
                               ByVal afClose() As Single,
                               ByVal fSARStep As Single,
                               ByVal fSARMax As Single) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      ' The bar count comes from the high array alone, so the low and close arrays must be at
      ' least as long.
      nBars = afHigh.Length

      If moIndicators.indParabolicSAR(nStartBar, nBars, afHigh, afLow, afClose, fSARStep, fSARMax, afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ' The failure result is sized from the high array, the same array that set nBars.
        ReDim afResult(afHigh.Length - 1)
      End If

      ParabolicSAR = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Both period values go straight to the array overload, applied to the current symbol's volume
  ''' series.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("PCTVOL", "OTIndi2016.CPercVolOscillator", "Indicator", "", "", "V", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PercentageVolumeOscillator(ByVal nPeriods1 As Integer, _
                              ByVal nPeriods2 As Integer) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' Only volume is read; the oscillator needs no price series.
      PercentageVolumeOscillator = PercentageVolumeOscillator(SymbolData.ArrVolume, nPeriods1, nPeriods2)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Percentage volume oscillator over a caller-supplied volume array, with the two period counts
  ''' forwarded in the order given.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("PCTVOL", "OTIndi2016.CPercVolOscillator", "Indicator", "", "", "V", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PercentageVolumeOscillator(ByVal afVolume() As Single, _
                                  ByVal nPeriods1 As Integer, _
                                  ByVal nPeriods2 As Integer) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afVolume.Length

      ' Any checks on the two periods happen inside indPercentageVolumeOscillator; a rejected
      ' combination shows up here as a False return.
      If moIndicators.indPercentageVolumeOscillator(nStartBar, nBars, afVolume, nPeriods1, nPeriods2, afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ' On failure every bar reads 0, the same length as the volume input.
        ReDim afResult(afVolume.Length - 1)
      End If

      PercentageVolumeOscillator = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Forwards the current symbol's close and volume series to the array overload.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("PVI", "OTIndi2016.CPosVolIndex", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PositiveVolumeIndex() As Single()
    Dim sTrace As String = String.Empty

    Try

      PositiveVolumeIndex = PositiveVolumeIndex(SymbolData.ArrClose, SymbolData.ArrVolume)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Positive volume index over caller-supplied arrays; apart from the routine it calls,
  ''' indPosVolumeIndex, it follows the NegativeVolumeIndex path.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("PVI", "OTIndi2016.CPosVolIndex", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PositiveVolumeIndex(ByVal afClose() As Single, _
                                      ByVal afVolume() As Single) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afClose.Length

      ' The close array sets the bar count here too, so the volume array must cover every close
      ' bar.
      If moIndicators.indPosVolumeIndex(nStartBar, nBars, afClose, afVolume, afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ReDim afResult(afClose.Length - 1)
      End If

      PositiveVolumeIndex = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Price oscillator over the current symbol's closes, with two period counts.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("PRO", "OTIndi2016.CPriceOscillator", "Indicator", "", "", "C", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PriceOscillator(ByVal nPeriods1 As Integer, _
                              ByVal nPeriods2 As Integer) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' Closes are passed as the generic data array, so the array overload also accepts any other
      ' single series.
      PriceOscillator = PriceOscillator(SymbolData.ArrClose, nPeriods1, nPeriods2)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Works on any one series in afData; nothing here ties it to closes.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("PRO", "OTIndi2016.CPriceOscillator", "Indicator", "", "", "C", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PriceOscillator(ByVal afData() As Single, _
                              ByVal nPeriods1 As Integer, _
                              ByVal nPeriods2 As Integer) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afData.Length

      ' The period arguments are forwarded unchanged and in order to indPriceOscillator.
      If moIndicators.indPriceOscillator(nStartBar, nBars, afData, nPeriods1, nPeriods2, afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ReDim afResult(afData.Length - 1)
      End If

      PriceOscillator = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Rate of change of the current symbol's closes over nPeriods bars.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("ROC", "OTIndi2016.CPriceRateChange", "Indicator", "", "", "C", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PriceRateOfChange(ByVal nPeriods As Integer) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' Delegates so that cleanup and failure handling live in one place, the array overload.
      PriceRateOfChange = PriceRateOfChange(SymbolData.ArrClose, nPeriods)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Rate of change over any caller-supplied series.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("ROC", "OTIndi2016.CPriceRateChange", "Indicator", "", "", "C", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function PriceRateOfChange(ByVal afData() As Single, _
                                    ByVal nPeriods As Integer) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afData.Length

      ' Bars before nPeriods have no earlier value to compare against; how they are filled is
      ' decided inside indPriceRateOfChange and CleanData.
      If moIndicators.indPriceRateOfChange(nStartBar, nBars, afData, nPeriods, afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ReDim afResult(afData.Length - 1)
      End If

      PriceRateOfChange = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Unlike most functions here, which register cpPlotTypeBoth, this one registers
  ''' cpPlotTypeShorts.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RWI_HIGH", "OTIndi2016.CRandomWalk", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.cpPlotTypeShorts)> _
  Public Function RandomWalkHigh(ByVal nLBMin As Integer, _
                              ByVal nLBMax As Integer) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' High, low and close are passed in the order the array overload expects.
      RandomWalkHigh = RandomWalkHigh(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nLBMin, nLBMax)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Computes the full random walk calculation and returns only its high series.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RWI_HIGH", "OTIndi2016.CRandomWalk", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.cpPlotTypeShorts)> _
  Public Function RandomWalkHigh(ByVal afHigh() As Single, _
                                 ByVal afLow() As Single, _
                                 ByVal afClose() As Single, _
                                 ByVal nLBMin As Integer, _
                                 ByVal nLBMax As Integer) As Single()
    Dim sTrace As String = String.Empty
    ' indRandomWalk fills three output series per call; this function keeps only afRandomWalkHigh,
    ' and the other two are dropped when it returns.
    Dim afRandomWalkHigh() As Single
    Dim afRandomWalkLow() As Single
    Dim afCum() As Single


    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afHigh.Length

      ' Cleanup runs only on the series that is returned; the low and cumulative outputs are not
      ' checked.
      If moIndicators.indRandomWalk(nStartBar, nBars, afHigh, afLow, afClose, nLBMin, nLBMax, afRandomWalkHigh, afRandomWalkLow, afCum) = True Then
        If CIndicatorLib.CleanData(afRandomWalkHigh) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ' The fallback length follows the high array, which also set nBars.
        ReDim afRandomWalkHigh(afHigh.Length - 1)
      End If

      RandomWalkHigh = afRandomWalkHigh

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Registers cpPlotTypeLongs, the counterpart of the cpPlotTypeShorts registration on
  ''' RandomWalkHigh.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RWI_LOW", "OTIndi2016.CRandomWalk", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.cpPlotTypeLongs)> _
  Public Function RandomWalkLow(ByVal nLBMin As Integer, _
                              ByVal nLBMax As Integer) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' Forwards the current symbol's high, low and close to the array overload below.
      RandomWalkLow = RandomWalkLow(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, nLBMin, nLBMax)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Same indRandomWalk call as RandomWalkHigh, but returns the low series, so each function runs
  ''' the full calculation on its own.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RWI_LOW", "OTIndi2016.CRandomWalk", "Indicator", "", "", "H,L,C", CProperty.enuLongsShorts.cpPlotTypeLongs)> _
  Public Function RandomWalkLow(ByVal afHigh() As Single, _
                                 ByVal afLow() As Single, _
                                 ByVal afClose() As Single, _
                                 ByVal nLBMin As Integer, _
                                 ByVal nLBMax As Integer) As Single()
    Dim sTrace As String = String.Empty
    Dim afRandomWalkHigh() As Single
    Dim afRandomWalkLow() As Single
    Dim afCum() As Single


    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afHigh.Length

      If moIndicators.indRandomWalk(nStartBar, nBars, afHigh, afLow, afClose, nLBMin, nLBMax, afRandomWalkHigh, afRandomWalkLow, afCum) = True Then
        ' Only the low series is cleaned and checked; a problem in the high or cumulative series
        ' does not raise the failure flag here.
        If CIndicatorLib.CleanData(afRandomWalkLow) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ' The zero-filled fallback replaces afRandomWalkLow, the array this function returns.
        ReDim afRandomWalkLow(afHigh.Length - 1)
      End If

      RandomWalkLow = afRandomWalkLow

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Relative strength of the current symbol's closes against the closes of sRefSymbol.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RS", "OTIndi2016.CRelativeStrength", "Indicator", "", "", "", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function RelativeStrength(ByVal nPeriods As Integer, _
                                   ByVal sRefSymbol As String) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' Forwards to the three-argument array overload, which fixes the unit to price.
      RelativeStrength = RelativeStrength(SymbolData.ArrClose, nPeriods, sRefSymbol)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Compares afData with the reference symbol's closes over nPeriods bars, always using the price
  ''' unit.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RS", "OTIndi2016.CRelativeStrength", "Indicator", "", "", "", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function RelativeStrength(ByVal afData() As Single, _
                                   ByVal nPeriods As Integer, _
                                   ByVal sRefSymbol As String) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afData.Length

      ' GetClose fetches the reference series on every call, and the unit is hard-coded to
      ' enuUnitPrice; the bar count still comes from afData alone.
      If moIndicators.indRelativeStrength(nStartBar, nBars, nPeriods, enuUnitType.enuUnitPrice, afData, GetClose(sRefSymbol), afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ReDim afResult(afData.Length - 1)
      End If

      RelativeStrength = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Adds an explicit unit, and its registration carries a quoted value in a slot the two-argument
  ''' registrations leave empty.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RS", "OTIndi2016.CRelativeStrength", "Indicator", """$SPX""", "", "", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function RelativeStrength(ByVal nPeriods As Integer, _
                                   ByVal sRefSymbol As String, _
                                   ByVal nUnit As enuUnitType) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' All four values go to the array overload, so the chosen unit reaches indRelativeStrength
      ' unchanged.
      RelativeStrength = RelativeStrength(SymbolData.ArrClose, nPeriods, sRefSymbol, nUnit)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' Same path as the three-argument overload, except that nUnit replaces the fixed price unit.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RS", "OTIndi2016.CRelativeStrength", "Indicator", """$SPX""", "", "", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function RelativeStrength(ByVal afData() As Single, _
                                   ByVal nPeriods As Integer, _
                                   ByVal sRefSymbol As String, _
                                   ByVal nUnit As enuUnitType) As Single()
    Dim sTrace As String = String.Empty
    Dim afResult() As Single

    Try

      Dim nBars As Integer
      Dim nStartBar As Integer = 0


      nBars = afData.Length

      ' The reference closes are fetched here by symbol name; how a short or missing reference
      ' series is treated is left to indRelativeStrength, and a False return takes the zero-filled
      ' branch.
      If moIndicators.indRelativeStrength(nStartBar, nBars, nPeriods, nUnit, afData, GetClose(sRefSymbol), afResult) = True Then
        If CIndicatorLib.CleanData(afResult) = False Then _SetVBAFailure(True)
      Else
        _SetVBAFailure(True)
        ReDim afResult(afData.Length - 1)
      End If

      RelativeStrength = afResult

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

  ''' <summary>
  ''' RSI of the current symbol's closes over nPeriods bars.
  ''' </summary>
  <COTLanguageFunctions(), _
   CProperty("RSI", "OTIndi2016.CRelStrengthIndex", "Indicator", "", "", "C", CProperty.enuLongsShorts.cpPlotTypeBoth)> _
  Public Function RelativeStrengthIndex(ByVal nPeriods As Integer) As Single()
    Dim sTrace As String = String.Empty

    Try

      ' Forwards to the overload that takes a data array and a period count, which performs the
      ' calculation and failure handling.
      RelativeStrengthIndex = RelativeStrengthIndex(SymbolData.ArrClose, nPeriods)

    Catch ex As Exception When FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers, sTrace)
      LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sTrace, False)

    End Try

  End Function

End Module
