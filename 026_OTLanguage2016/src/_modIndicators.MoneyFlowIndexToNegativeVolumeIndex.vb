' Computes trading indicators for the scripting language: Money Flow Index, several moving-average
' types, upper and lower envelope bands, and Negative Volume Index. Each indicator has a short
' overload that reads bar series (high, low, close, volume) from SymbolData and forwards them to
' an overload taking arrays. All array overloads except MovingAverage pass the whole series,
' starting at index 0, to the shared moIndicators object; MovingAverage instead picks one of the
' other averages by a letter code. When the library reports failure, or CleanData returns False,
' the code calls _SetVBAFailure(True); on library failure the caller also gets a zero-filled array
' as long as the input. An exception accepted by the FilterNativeException filter is logged with
' native details, and the function then ends with no return value, giving Nothing.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports DrasaDex.modOTError
Imports Editor
Imports OTIndi2016.CIndicatorLib

Partial Public Module _modIndicators
   
   'All objects in this module share this one library object
   
   
   '-------------------------------------------------------------------------------
   'FUNCTION: MoneyFlowIndex
   'Returns the MFI for the current/last symbol & resolution using the given
   'number of periods.
   '-------------------------------------------------------------------------------
   <CProperty("MFI", _
              "OTIndi2016.CMoneyFlowIndex", _
              "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.eLNS_Shorts)> _
   <COTLanguageFunctions()> _
      Public Function MoneyFlowIndex(ByVal nPeriods As Integer) _
      As Single()
      
      ' Carries the native exception text that FilterNativeException may supply, so it can be
      ' appended to the logged stack trace.
      Dim sExceptionInfo As String
      
      ' Starts as an empty string so the log concatenation below has a defined value before the
      ' filter runs.
      sExceptionInfo = String.Empty
      Try
         
                 ' The four series are passed in the order the array overload declares them (high,
                 ' low, close, volume); failure flagging and zero-filling happen in that overload,
                 ' not here.
                 Return MoneyFlowIndex(SymbolData.ArrHigh, SymbolData.ArrLow, SymbolData.ArrClose, SymbolData.ArrVolume, nPeriods)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' Runs only when FilterNativeException returns True; Marshal.GetExceptionPointers is
         ' evaluated inside the When filter, while the exception is still being dispatched and its
         ' native pointers are available. After logging, control reaches End Function with no
         ' Return, so the caller receives Nothing rather than an array. An exception the filter
         ' rejects propagates to the caller.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MoneyFlowIndex
   'Returns the MFI for the given data using the given number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("MFI", _
              "OTIndi2016.CMoneyFlowIndex", _
              "Indicator", "", "", "H,L,C,V", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function MoneyFlowIndex(ByVal afHigh() As Single, _
                                     ByVal afLow() As Single, _
                                     ByVal afClose() As Single, _
                                     ByVal afVolume() As Single, _
                                     ByVal nPeriods As Integer) _
                                     As Single()
        
      ' Filled by the library on success; on failure it is replaced with a zero array sized to the
      ' input.
      Dim afOut() As Single
      ' Success flag from the library call; it alone decides which branch below runs.
      Dim eRet As Boolean
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      ' Start bar for the computation.
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         ' Starting at bar 0 and spanning the full length means the whole history is recomputed on
         ' every call.
         lBeg = 0
         ' Only the high array's length is passed, so low, close and volume are treated as having
         ' the same length. If afHigh is Nothing, reading Length throws before the library is
         ' reached.
         lDataLength = afHigh.Length
         
         ' nPeriods goes through unchanged; this code does no range check, so a rejected period
         ' count shows up only as eRet being False.
         eRet = moIndicators.indMoneyFlowIndex(lBeg, _
                                               lDataLength, _
                                               afHigh, _
                                               afLow, _
                                               afClose, _
                                               afVolume, _
                                               nPeriods, _
                                               afOut)

         ' Success path: the library output is still passed to CleanData before it is returned.
         If eRet Then
            ' When CleanData returns False, the failure flag is raised, but afOut is still
            ' returned unchanged by this code.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
                     ' Library failure: raise the flag and return zeros, one element per input
                     ' bar. For 100 bars, ReDim afOut(99) gives 100 elements of 0.0; for an empty
                     ' afHigh, ReDim afOut(-1) gives an empty array.
                     _SetVBAFailure(True)
                     ReDim afOut(afHigh.Length - 1)
         End If

                 ' A single return serves both branches, so every path that does not throw hands
                 ' back an array.
                 Return afOut
        
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' Same logging as the other wrappers; the function then yields Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverage
   'Returns the requested moving average for the current/last symbol & resolution
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("MOV", "OTIndi2016.CSimpleMovAvg", "Indicator", """S""", "", "C", CProperty.enuLongsShorts.eLNS_Mids)> _
      Public Function MovingAverage(ByVal nPeriods As Integer, _
                                    ByVal sType As String) _
                                    As Single()
                
      ' Native exception text for the log, as in the other wrappers.
      Dim sExceptionInfo As String
                        
      sExceptionInfo = String.Empty
      Try
        
                 ' Averages here use close prices only; sType is passed through untouched, and the
                 ' array overload interprets it.
                 Return MovingAverage(SymbolData.ArrClose, nPeriods, sType)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverage
   'Returns the requested moving average for the given data
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("MOV", "OTIndi2016.CSimpleMovAvg", "Indicator", """S""", "", "C", CProperty.enuLongsShorts.eLNS_Mids)> _
      Public Function MovingAverage(ByVal afData() As Single, _
                                    ByVal nPeriods As Integer, _
                                    ByVal sType As String) _
                                    As Single()
      
      ' Used only in the Case Else branch; each known type returns its helper's array directly.
      Dim afOut() As Single
            
      Dim sExceptionInfo As String
      
      sExceptionInfo = String.Empty
      ' Exceptions from the chosen helper are normally handled inside that helper, so this handler
      ' mainly sees errors raised while selecting or sizing the result.
      Try
         
         ' Upper- and lower-case forms of each letter are listed, so either case is accepted. A
         ' longer code such as "EMA" matches no case and falls to Case Else.
         Select Case sType
                ' Each branch calls the array overload of that average, so library-failure and
                ' CleanData handling come from there unchanged.
                Case "E", "e" : Return MovingAverageExponential(afData, nPeriods)
                ' "S" selects the simple average, the same path MovingAverageSimple takes.
                Case "S", "s" : Return MovingAverageSimple(afData, nPeriods)
                ' "T" selects the triangular average.
                Case "T", "t" : Return MovingAverageTriangular(afData, nPeriods)
                ' "W" selects the weighted average.
                Case "W", "w" : Return MovingAverageWeighted(afData, nPeriods)
                ' "Z" selects the zero-lag exponential average.
                Case "Z", "z" : Return MovingAverageZeroLagExponential(afData, nPeriods)
         ' Unknown type letter: the failure flag is raised and zeros are returned instead of an
         ' error.
         Case Else
            _SetVBAFailure(True)
            ' One zero per input element; for sType "X" with 20 closes, the caller gets 20 zeros.
            ReDim afOut(afData.Length - 1)
            Return afOut
         End Select
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' Logs, then the function yields Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageAdaptive
   'Returns the adaptive MA for the current/last symbol & resolution using
   'up to the given periods.
   '-------------------------------------------------------------------------------
   <CProperty("AMA", "", "Indicator", "14, 14, 14", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageAdaptive(ByVal nEffPeriods As Integer, _
                                         ByVal nFastPeriods As Integer, _
                                         ByVal nSlowPeriods As Integer) _
                                         As Single()
       
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
         
      sExceptionInfo = String.Empty
      Try
       
                 ' Reads close prices and keeps this function's parameter order (efficiency, fast,
                 ' slow) for the array overload.
                 Return MovingAverageAdaptive(SymbolData.ArrClose, nEffPeriods, nFastPeriods, nSlowPeriods)
               
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageAdaptive
   'Returns the adaptive MA for the given data using
   'up to the given periods.
   '-------------------------------------------------------------------------------
   <CProperty("AMA", "", "Indicator", "14, 14, 14", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageAdaptive(ByVal afData() As Single, _
                                         ByVal nEffPeriods As Integer, _
                                         ByVal nFastPeriods As Integer, _
                                         ByVal nSlowPeriods As Integer) _
                                         As Single()
      
      ' Library success flag.
      Dim eRet As Boolean
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         ' Whole series from bar 0, as in the other array overloads.
         lBeg = 0
         ' The input length both sizes the library run and sizes the zero array on failure.
         lDataLength = afData.Length
                 
         ' The library receives fast periods, then slow periods, then efficiency periods, which
         ' differs from this function's own parameter order. If either signature changes, this
         ' mapping must be kept, or the three periods would be swapped silently, since all three
         ' are Integers.
         eRet = moIndicators.indMovingAverageAdaptive(lBeg, _
                                                      lDataLength, _
                                                      afData, _
                                                      nFastPeriods, _
                                                      nSlowPeriods, _
                                                      nEffPeriods, _
                                                      afOut)

         ' Success still goes through CleanData.
         If eRet Then
            ' A False result from CleanData raises the flag, and the library output is still
            ' returned.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
                     ' Library failure: raise the flag and return zeros with the input's length.
                     _SetVBAFailure(True)
                     ReDim afOut(afData.Length - 1)
         End If

                 ' One return for both outcomes.
                 Return afOut
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
       
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageEnvelopeLower
   'Returns the moving average lower Envelope line for the current/last symbol & 
   'resolution using the given number of periods, offset, Above %, Below %.
   '-------------------------------------------------------------------------------
   <CProperty("ENV_LOWER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.eLNS_Longs)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageEnvelopeLower(ByVal nPeriods As Integer, _
                                              ByVal nOffset As Integer, _
                                              ByVal fPctAbove As Single, _
                                              ByVal fPctBelow As Single) _
                                              As Single()
       
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
      sExceptionInfo = String.Empty
      Try
                
                 ' The envelope uses both highs and lows; offset and both percentages pass through
                 ' unchanged.
                 Return MovingAverageEnvelopeLower(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, nOffset, fPctAbove, fPctBelow)
               
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageEnvelopeLower
   'Returns the moving average lower Envelope line for the given data using 
   'the given number of periods, offset, Above %, Below %.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("ENV_LOWER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.eLNS_Longs)> _
   Public Function MovingAverageEnvelopeLower(ByVal afHigh() As Single, _
                                              ByVal afLow() As Single, _
                                              ByVal nPeriods As Integer, _
                                              ByVal nOffset As Integer, _
                                              ByVal fPctAbove As Single, _
                                              ByVal fPctBelow As Single) _
                                              As Single()
      
      ' Library success flag; it covers both bands produced by the single call.
      Dim eRet As Boolean
      ' Receives the band this function does not return; one library call produces both bands, and
      ' only one is kept.
      Dim afIgnore() As Single
      ' The band returned to the caller.
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         ' Whole series from bar 0.
         lBeg = 0
         ' Only afHigh's length is passed, so afLow is treated as the same length.
         lDataLength = afHigh.Length
         
         ' afIgnore is in the ninth argument and afOut in the tenth. MovingAverageEnvelopeUpper
         ' uses the reverse order and returns what lands in the ninth, so swapping these two would
         ' swap the bands.
         eRet = moIndicators.indMovingAverageEnvelope(lBeg, _
                                                      lDataLength, _
                                                      afHigh, _
                                                      afLow, _
                                                      nPeriods, _
                                                      nOffset, _
                                                      fPctAbove, _
                                                      fPctBelow, _
                                                      afIgnore, _
                                                      afOut)
         ' Only afOut is checked and cleaned; afIgnore is dropped whatever it holds.
         If eRet Then
            ' A False result from CleanData raises the flag, but the band is still returned.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
            ' Library failure: raise the flag and return zeros sized to afHigh, one per bar.
            _SetVBAFailure(True)
            ReDim afOut(afHigh.Length - 1)
         End If
         
         ' Returned in both branches.
         Return afOut
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageEnvelopeUpper
   'Returns the moving average upper Envelope line for the current/last symbol & 
   'resolution using the given number of periods, offset, Above %, Below %.
   '-------------------------------------------------------------------------------
   <CProperty("ENV_UPPER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.eLNS_None)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageEnvelopeUpper(ByVal nPeriods As Integer, _
                                              ByVal nOffset As Integer, _
                                              ByVal fPctAbove As Single, _
                                              ByVal fPctBelow As Single) _
                                             As Single()
         
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
         
      sExceptionInfo = String.Empty
      Try
                
                 ' Same inputs as MovingAverageEnvelopeLower; only the band picked from the
                 ' library output differs.
                 Return MovingAverageEnvelopeUpper(SymbolData.ArrHigh, SymbolData.ArrLow, nPeriods, nOffset, fPctAbove, fPctBelow)
               
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageEnvelopeUpper
   'Returns the moving average upper Envelope line for the given data using 
   'the given number of periods, offset, Above %, Below %.
   '-------------------------------------------------------------------------------
   <CProperty("ENV_UPPER", "", "Indicator", "9,1,1,0", "", "H,L", CProperty.enuLongsShorts.eLNS_None)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageEnvelopeUpper(ByVal afHigh() As Single, _
                                              ByVal afLow() As Single, _
                                              ByVal nPeriods As Integer, _
                                              ByVal nOffset As Integer, _
                                              ByVal fPctAbove As Single, _
                                              ByVal fPctBelow As Single) _
                                              As Single()
                    
      ' Library success flag for the two-band call.
      Dim eRet As Boolean
      ' Receives the other band, here the one in the tenth argument, which is discarded.
      Dim afIgnore() As Single
      ' Receives the ninth argument's band, the one this function returns.
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         lBeg = 0
         ' Length taken from afHigh; afLow is treated as matching.
         lDataLength = afHigh.Length
         
         ' Argument order matches the lower-band call except for the last two outputs, which are
         ' reversed.
         eRet = moIndicators.indMovingAverageEnvelope(lBeg, _
                                                      lDataLength, _
                                                      afHigh, _
                                                      afLow, _
                                                      nPeriods, _
                                                      nOffset, _
                                                      fPctAbove, _
                                                      fPctBelow, _
                                                      afOut, _
                                                      afIgnore)
         ' Only the returned band goes through CleanData.
         If eRet Then
            ' A False result from CleanData raises the flag, and afOut is returned as is.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
            ' On library failure the caller gets one zero per bar of afHigh.
            _SetVBAFailure(True)
            ReDim afOut(afHigh.Length - 1)
         End If
         
         ' Returned in both branches.
         Return afOut
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
       
   End Function
   
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageExponential
   'Returns the moving EMA of the current/last symbol & resolution for the given
   'number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("EMA", "OTIndi2016.CExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function MovingAverageExponential(ByVal nPeriods As Integer) _
      As Single()
      
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
      
      sExceptionInfo = String.Empty
      Try
        
                 ' Close prices only; this is also the target of the "E" and "e" codes through
                 ' MovingAverage.
                 Return MovingAverageExponential(SymbolData.ArrClose, nPeriods)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageExponential
   'Returns the moving EMA of the given data for the given number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("EMA", "OTIndi2016.CExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function MovingAverageExponential(ByVal afData() As Single, _
                                               ByVal nPeriods As Integer) _
                                               As Single()
      
      ' Library success flag.
      Dim eRet As Boolean
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         ' Whole series from bar 0.
         lBeg = 0
         ' The output is expected to line up bar for bar with afData; the failure branch keeps
         ' that length.
         lDataLength = afData.Length
         
         ' nPeriods passes through unchecked; a value the library rejects shows up as eRet =
         ' False.
         eRet = moIndicators.indExpMovAvg(lBeg, _
                                          lDataLength, _
                                          afData, _
                                          nPeriods, _
                                          afOut)
         ' Success path, followed by the CleanData pass.
         If eRet Then
            ' A False result from CleanData raises the flag but keeps the computed values.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
                     ' Failure: raise the flag and return zeros. With 30 closes, ReDim afOut(29)
                     ' returns 30 zeros.
                     _SetVBAFailure(True)
                     ReDim afOut(afData.Length - 1)
         End If

                 ' Single return for both branches.
                 Return afOut
      
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageSimple
   'Returns the moving simple MA of the current/last symbol & resolution for 
   'the given number of periods.
   '-------------------------------------------------------------------------------
   <CProperty("SMA", "OTIndi2016.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageSimple(ByVal nPeriods As Integer) _
   As Single()
      
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
      
      sExceptionInfo = String.Empty
      Try
        
                 ' Close prices only; MovingAverage's "S" and "s" codes reach the array overload
                 ' directly.
                 Return MovingAverageSimple(SymbolData.ArrClose, nPeriods)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageSimple
   'Returns the moving simple MA of the given data for the given number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("SMA", "OTIndi2016.CSimpleMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
   Public Function MovingAverageSimple(ByVal afData() As Single, _
                                               ByVal nPeriods As Integer) _
                                               As Single()
      
      ' Library success flag.
      Dim eRet As Boolean
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         ' Whole series from bar 0.
         lBeg = 0
         ' The length of afData sets both the library span and the failure-array size.
         lDataLength = afData.Length
         
         ' Same call shape as the other single-series averages: start, length, data, periods,
         ' output.
         eRet = moIndicators.indSimpleMovAvg(lBeg, _
                                             lDataLength, _
                                             afData, _
                                             nPeriods, _
                                             afOut)
         ' Success still goes through CleanData.
         If eRet Then
            ' The flag is raised if CleanData returns False, but afOut is returned anyway.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
                     ' Failure: raise the flag and return zeros, one per element of afData.
                     _SetVBAFailure(True)
                     ReDim afOut(afData.Length - 1)
         End If

                 ' Returned in both branches.
                 Return afOut
      
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageTriangular
   'Returns the moving TMA for the current/last symbol & resolution using the
   'given number of periods.
   '-------------------------------------------------------------------------------
   <CProperty("TMA", "OTIndi2016.CTriangularMovingAverage", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageTriangular(ByVal nPeriods As Integer) _
   As Single()
      
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
      
      sExceptionInfo = String.Empty
      Try
        
                 ' Close prices only; MovingAverage's "T" and "t" codes call the array overload
                 ' directly.
                 Return MovingAverageTriangular(SymbolData.ArrClose, nPeriods)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageTriangular
   'Returns the moving TMA for the given data using the given number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("TMA", "OTIndi2016.CTriangularMovingAverage", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function MovingAverageTriangular(ByVal afData() As Single, _
                                              ByVal nPeriods As Integer) _
                                              As Single()
      
      ' Library success flag.
      Dim eRet As Boolean
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         ' Whole series from bar 0.
         lBeg = 0
         ' The input length also sizes the zero array on failure.
         lDataLength = afData.Length
         
         ' Single-series call; nPeriods is not checked here.
         eRet = moIndicators.indTriangularMovingAverage(lBeg, _
                                                        lDataLength, _
                                                        afData, _
                                                        nPeriods, _
                                                        afOut)
         ' Success path with the CleanData pass.
         If eRet Then
            ' The flag is raised on a False result from CleanData, and the library output is still
            ' returned.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
                     ' Failure: raise the flag and return zeros matching afData's length, for
                     ' example 50 zeros for 50 closes.
                     _SetVBAFailure(True)
                     ReDim afOut(afData.Length - 1)
         End If

                 ' Returned in both branches.
                 Return afOut
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageWeighted
   'Returns the moving weighted MA for the current/last symbol & resolution using
   'the given number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("WMA", "OTIndi2016.CWeightedMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function MovingAverageWeighted(ByVal nPeriods As Integer) _
      As Single()
      
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
      
      sExceptionInfo = String.Empty
      Try
        
                 ' Close prices only; MovingAverage's "W" and "w" codes call the array overload
                 ' directly.
                 Return MovingAverageWeighted(SymbolData.ArrClose, nPeriods)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageWeighted
   'Returns the moving weighted MA for the given data using the given number
   'of periods.
   '-------------------------------------------------------------------------------
   <CProperty("WMA", "OTIndi2016.CWeightedMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
   <COTLanguageFunctions()> _
   Public Function MovingAverageWeighted(ByVal afData() As Single, _
                                         ByVal nPeriods As Integer) _
                                         As Single()
      
      ' Library success flag.
      Dim eRet As Boolean
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
             
         ' Whole series from bar 0.
         lBeg = 0
         ' Length of afData, reused for the failure array.
         lDataLength = afData.Length
         
         ' Single-series call with the same argument layout as the simple average.
         eRet = moIndicators.indWeightedMovAvg(lBeg, _
                                               lDataLength, _
                                               afData, _
                                               nPeriods, _
                                               afOut)
         ' Success still goes through CleanData.
         If eRet Then
            ' A False result from CleanData raises the flag without discarding the output.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
                     ' Failure: raise the flag and return one zero per input element.
                     _SetVBAFailure(True)
                     ReDim afOut(afData.Length - 1)
         End If

                 ' Returned in both branches.
                 Return afOut

      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageZeroLagExponential
   'Returns the moving ZEMA for the current/last symbol & resolution using the
   'given number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("ZMA", "OTIndi2016.CZeroLagExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function MovingAverageZeroLagExponential(ByVal nPeriods As Integer) _
      As Single()
      
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
      
      sExceptionInfo = String.Empty
      Try
        
                 ' Close prices only; MovingAverage's "Z" and "z" codes call the array overload
                 ' directly.
                 Return MovingAverageZeroLagExponential(SymbolData.ArrClose, nPeriods)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   '-------------------------------------------------------------------------------
   'FUNCTION: MovingAverageZeroLagExponential
   'Returns the moving ZEMA for the given data using the given number of periods.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("ZMA", "OTIndi2016.CZeroLagExpMovAvg", "Indicator", "", "", "C", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function MovingAverageZeroLagExponential(ByVal afData() As Single, _
                                                      ByVal nPeriods As Integer) _
                                                      As Single()
      
      ' Library success flag.
      Dim eRet As Boolean
      Dim afOut() As Single
      Dim sExceptionInfo As String
      Dim lDataLength As Integer
      Dim lBeg As Integer
      
      sExceptionInfo = String.Empty
      Try
      
         ' Whole series from bar 0.
         lBeg = 0
         ' The input length also sizes the zero array on failure.
         lDataLength = afData.Length
         
         ' Single-series call; nPeriods goes through unchanged.
         eRet = moIndicators.indZeroLagExponentialMovingAverage(lBeg, _
                                                                lDataLength, _
                                                                afData, _
                                                                nPeriods, _
                                                                afOut)
         ' Success path, followed by the CleanData pass.
         If eRet Then
            ' The flag is raised on a False result from CleanData, and afOut is still returned.
            If Not CleanData(afOut) Then
               _SetVBAFailure(True)
            End If
         Else
                     ' Failure: raise the flag and return zeros with afData's length.
                     _SetVBAFailure(True)
                     ReDim afOut(afData.Length - 1)
         End If

                 ' Returned in both branches.
                 Return afOut
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' The function yields Nothing after this.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function

   '-------------------------------------------------------------------------------
   'FUNCTION: NegativeVolumeIndex
   'Returns the Negative Volume Index (NVI) for the current/last symbol &
   'resolution.
   '-------------------------------------------------------------------------------
   <COTLanguageFunctions()> _
   <CProperty("NVI", "OTIndi2016.CNegVolIndex", "Indicator", "", "", "C,V", CProperty.enuLongsShorts.eLNS_Shorts)> _
      Public Function NegativeVolumeIndex() _
      As Single()
      
      ' Native exception text for the log entry.
      Dim sExceptionInfo As String
      
      sExceptionInfo = String.Empty
      Try
        
                 ' NVI takes no period argument; it is driven only by the close and volume series
                 ' read from SymbolData and passed to the two-array overload.
                 Return NegativeVolumeIndex(SymbolData.ArrClose, SymbolData.ArrVolume)
         
      Catch oExcept As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExceptionInfo)
         ' After logging, the caller gets Nothing.
         LogError(oExcept, Err.Number, Err.Description, oExcept.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sExceptionInfo, False)
      End Try
      
   End Function
   
   
End Module
