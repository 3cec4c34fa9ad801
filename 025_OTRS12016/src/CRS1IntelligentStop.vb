' Implements an exit stop with three levels. From each anchor bar it sets a fixed stop against the
' trade, a trailing stop that ratchets with the opposite price band, and an arming level on the
' profit side that must be crossed before the trailing stop can fire. CalculateExit scans bars
' from the entry to find the exit bar. Plot replays the same rules over each trade from the
' signals object to draw the lines. Both size every distance through GetStop, and both re-anchor
' instead of exiting when an armed trail is hit while the Trend Intensity Index shows a strong
' trend in the trade's favour.
Option Strict On
Option Explicit On

Imports DrasaDex
Imports OTIndicators2016
Imports System.Security.Permissions

Public Class CRS1IntelligentStop
    Inherits CStopBase

    ''' <summary>
    ''' Parameters are read back by index: 0 is the arming distance (registered as Threshold), 1 the
    ''' trailing distance, 2 the fixed distance and 3 the ATR period count. The three lines are, in
    ''' order, the armed trail, the unarmed trail and the fixed stop.
    ''' </summary>
    Public Sub New()
        Name = "RS1 Intelligent Stop" : ShortName = "RS1I"
        AddParameter("Threshold", enuParamType.enuParamTypeFloat, 5)
        AddParameter("Trailing Stop", enuParamType.enuParamTypeFloat, 3)
        AddParameter("Fixed Stop", enuParamType.enuParamTypeFloat, 8)
        AddParameter("ATR Periods", enuParamType.enuParamTypeInteger, 14)
        AddLine("Armed Trailing Stop", &H8000, enuLineStyle.enuLineStyleSolid, 1)
        AddLine("Trailing Stop", &H8000, enuLineStyle.enuLineStyleDot, 1)
        AddLine("Fixed Stop", &HFF, enuLineStyle.enuLineStyleDash, 1)
    End Sub


    ''' <summary>
    ''' Fills tExitInfo with the first bar from lEntryRec onward at which the stop fires; if nothing
    ''' fires, the record is marked active and its exit fields stay as they were. The scan ends at
    ''' the exit bar already in tExitInfo when one is set, or at the last data bar otherwise.
    ''' fEntryValue is ByVal and is reassigned at each anchor, so the caller's value survives only
    ''' where the entry option leaves it unchanged.
    ''' </summary>
    Public Overrides Sub CalculateExit(ByVal bLong As Boolean, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal lEntryRec As Integer, ByVal fEntryValue As Single, ByVal bCloseThruStop As Boolean, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short, ByRef tExitInfo As INSStops.TypeExitInfo)
        Dim sNativeStackInfo As String = String.Empty
        Try

            Dim afTrendIntensity() As Single = Nothing
            Dim afLowerBand() As Single
            Dim afUpperBand() As Single
            Dim bHaveEntry As Boolean
            Dim bSignal As Boolean
            Dim fStop As Single
            Dim fThresholdValue As Single
            Dim fTrailingStopValue As Single
            Dim i As Integer
            Dim j As Integer
            Dim fArmingLevel As Single

            afTrendIntensity = Nothing
            bHaveEntry = False

            'Valid entry record?
            If lEntryRec <= 0 Then Return

            'Check for invalid stop values
            If mafParamValue(3) <= 0 AndAlso mnUnit = enuPriceUnit.enuPriceUnitATR Then Return


            'Set flag
            tExitInfo.bActive = True

            If tExitInfo.nExitBar > 0 Then
                j = tExitInfo.nExitBar
            Else
                j = oDP.NumRec - 1
            End If

            'Get arrays
            If mbUseClosePrice Then
                ' In close-only mode both bands are the close series, so the arming, trailing and
                ' stop tests all compare closes.
                afUpperBand = oDP.ArrClose()
                afLowerBand = oDP.ArrClose()
            Else
                afUpperBand = oDP.ArrHigh()
                afLowerBand = oDP.ArrLow()
            End If


            ' The trend intensity values run from 90 bars before entry (or bar 0) through the last
            ' bar scanned (j), with periods 60 and 30. Example:
            ' entry 200 and j 300 give start 110 and count 191. On failure the stop stays
            ' active but no exit is set.
            If oIndicators.indTrendIntensityIndex(System.Math.Max(0, lEntryRec - 90), j - System.Math.Max(0, lEntryRec - 90) + 1, oDP.ArrClose(), 60, 30, afTrendIntensity) = False Then Exit Sub


            'Look for exit
            If bLong Then
                ' The first bar, and the bar after any re-anchor, sets up the levels; every later
                ' bar raises the trail and tests for an exit.
                For i = lEntryRec To j
                    If bHaveEntry = False Then

                        'Update entry vals
                        Select Case mnEntryCalcOption
                            ' On the entry bar this option keeps the caller's entry value and on a
                            ' re-anchor bar it takes that bar's close; an option not listed here
                            ' leaves fEntryValue unchanged, so a re-anchor reuses the previous
                            ' value.
                            Case INSStops.enuEntryCalcOptions.UseClosePriceAfterEntryBar
                                If i <> lEntryRec Then
                                    fEntryValue = oDP.Close(i)
                                End If
                            Case INSStops.enuEntryCalcOptions.UseOpenPrice
                                fEntryValue = oDP.Open(i)
                            Case INSStops.enuEntryCalcOptions.UseClosePrice
                                fEntryValue = oDP.Close(i)
                            Case INSStops.enuEntryCalcOptions.UseFilledTargetPrice
                                fEntryValue = oDP.Low(i)
                        End Select

                        'Compute threshold value
                        fThresholdValue = fEntryValue - GetStop(oDP, i, fEntryValue, mafParamValue(2))

                        'Compute trailing stop value
                        fStop = GetStop(oDP, i, fEntryValue, mafParamValue(1))

                        'Compute trailing stop value
                        fTrailingStopValue = fEntryValue - fStop

                        're-compute sig's value
                        fArmingLevel = fEntryValue + GetStop(oDP, i, fEntryValue, mafParamValue(0))

                        ' Example in percent units with the default parameters 5, 3 and 8: an
                        ' entry value of 100 gives a fixed stop at 92, a trail distance of 3 with
                        ' the trail starting at 97, and an arming level at 105. Arming is cleared
                        ' because each new anchor must be crossed again.
                        bSignal = False
                        ' The anchor bar is never tested for an exit; testing starts on the
                        ' following bar.
                        bHaveEntry = True
                    Else
                        'Update trailing stop value
                        fTrailingStopValue = System.Math.Max(fTrailingStopValue, afLowerBand(i) - fStop)

                        ' Arming is sticky until the next re-anchor, and it is checked before the
                        ' exit test, so one bar whose high passes the arming level and whose low
                        ' drops under the trail exits on that bar.
                        If afUpperBand(i) > fArmingLevel Then
                            bSignal = True
                        End If

                        'Exit?
                        If afLowerBand(i) < fThresholdValue Then

                            ' The fixed stop is tested first and fires whether or not the stop is
                            ' armed, whatever the trend strength.
                            tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                            tExitInfo.nExitBar = i

                            Exit Sub
                        ElseIf bSignal And afLowerBand(i) < fTrailingStopValue Then
                            'trend strength
                            If afTrendIntensity(i) > 80 Then
                                ' With the index above 80 the trail hit becomes a re-anchor: the
                                ' next bar recomputes the entry value and all three levels and
                                ' clears arming. Example: trail 104, low 103.5, index 85 gives no
                                ' exit.
                                bHaveEntry = False
                            Else
                                tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                                tExitInfo.nExitBar = i
                                Exit Sub
                            End If
                        End If
                    End If
                Next i
            Else
                ' This branch mirrors the long scan: the fixed stop and trail sit above the entry,
                ' the trail ratchets down with the upper band plus the distance, arming needs the
                ' lower band below the arming level, and a re-anchor needs the index below 20.
                For i = lEntryRec To j
                    If bHaveEntry = False Then

                        'Update entry vals
                        Select Case mnEntryCalcOption
                            Case INSStops.enuEntryCalcOptions.UseClosePriceAfterEntryBar
                                If i <> lEntryRec Then
                                    fEntryValue = oDP.Close(i)
                                End If
                            Case INSStops.enuEntryCalcOptions.UseOpenPrice
                                fEntryValue = oDP.Open(i)
                            Case INSStops.enuEntryCalcOptions.UseClosePrice
                                fEntryValue = oDP.Close(i)
                            Case INSStops.enuEntryCalcOptions.UseFilledTargetPrice
                                ' For a short, the filled-target option anchors on the bar's high
                                ' rather than its low.
                                fEntryValue = oDP.High(i)
                        End Select


                        'Compute threshold value
                        fThresholdValue = fEntryValue + GetStop(oDP, i, fEntryValue, mafParamValue(2))

                        'Compute trailing stop value
                        fStop = GetStop(oDP, i, fEntryValue, mafParamValue(1))

                        'set trailing stop value
                        fTrailingStopValue = fEntryValue + fStop


                        're-compute sig's value
                        fArmingLevel = fEntryValue - GetStop(oDP, i, fEntryValue, mafParamValue(0))
                        ' Example in percent units with defaults 5, 3 and 8: an entry value of 100
                        ' gives a fixed stop at 108, a trail starting at 103 and an arming level
                        ' at 95.
                        bSignal = False
                        bHaveEntry = True
                    Else
                        'Update trailing stop value
                        fTrailingStopValue = System.Math.Min(fTrailingStopValue, afUpperBand(i) + fStop)

                        If afLowerBand(i) < fArmingLevel Then
                            bSignal = True
                        End If

                        'Exit?
                        If afUpperBand(i) > fThresholdValue Then


                            tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                            tExitInfo.nExitBar = i

                            Exit Sub
                        ElseIf bSignal And afUpperBand(i) > fTrailingStopValue Then
                            ' A strong down-trend (index below 20) re-anchors on the next bar
                            ' instead of exiting.
                            If afTrendIntensity(i) < 20 Then
                                bHaveEntry = False
                            Else
                                tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                                tExitInfo.nExitBar = i
                                Exit Sub
                            End If
                        End If
                    End If
                Next i
            End If


        Catch exc As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            ' Reached only when the filter accepts the exception; other exceptions propagate. The
            ' filter is handed sNativeStackInfo, which is then appended to the logged stack trace.
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace + ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, False)
        End Try
    End Sub


    ''' <summary>
    ''' Turns a distance parameter into a price distance in the selected unit. The parameter named
    ''' lEntryRec is the bar being anchored, and in ATR mode the ATR is read from the bar before it.
    ''' Callers only pass bars of at least 1, so that index is not negative. Examples: percent with
    ''' entry 50 and value 3 gives 1.5; an ATR of 2 with value 3 gives 6.
    ''' </summary>
    Private Function GetStop(ByVal oDP As CNSDPBase, ByVal lEntryRec As Integer, ByVal fEntryValue As Single, ByVal fValue As Single) As Single
        Dim fATRValue As Single
        Dim fReturn As Single

        'Calculate the stop value
        If mnUnit = enuPriceUnit.enuPriceUnitATR Then
            fATRValue = oDP.ATREx(lEntryRec - 1, CInt(mafParamValue(3)))

            ' An ATR that is not positive or lies outside the ±1e38 range falls back to 1% of the
            ' entry value, e.g. 1 for an entry of 100.
            If fATRValue > -1.0E+38 And fATRValue < 1.0E+38 And fATRValue > 0 Then
                fReturn = fValue * fATRValue
            Else
                fReturn = fEntryValue * 0.01!
            End If
        ElseIf mnUnit = enuPriceUnit.enuPriceUnitPercent Then
            fReturn = fEntryValue * fValue / 100
        ElseIf mnUnit = enuPriceUnit.enuPriceUnitPip AndAlso oDP.SymbolType = enuSymbolType.enuSymbolTypeForex Then
            ' Pip scaling applies only to forex symbols; a pip unit on any other symbol reaches
            ' the last branch and uses the value as a raw price distance.
            fReturn = fValue * CType(oDP.ProfitData.Pip, Single)
        Else
            fReturn = fValue
        End If

        Return fReturn
    End Function

    ''' <summary>
    ''' Redraws the stop for every trade the signals object reports, replaying the anchor, arm and
    ''' trail rules into afStopValue bar by bar. Line segments are collected and drawn together at
    ''' the end. Unlike CalculateExit, each trade's loop runs on to the trade's exit bar instead of
    ''' stopping at the first hit, and the trend index covers the whole series.
    ''' </summary>
    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short)
        Dim sNativeStackInfo As String = String.Empty
        Try

            Dim af2DPolyLinex()() As Single = Nothing
            Dim af2DPolyLiney()() As Single = Nothing
            Dim afHigh() As Single
            Dim afLow() As Single
            Dim afTrendIntensity() As Single = Nothing
            Dim afStopValue() As Single
            Dim an2DPolyPoints() As Integer = Nothing
            Dim an2DPolyType() As Short = Nothing
            Dim bHaveEntry As Boolean
            Dim bHaveTrade As Boolean
            Dim bLong As Boolean
            Dim bSignal As Boolean
            Dim fEntryValue As Single
            Dim fStop As Single
            Dim fThresholdValue As Single
            Dim fArmingLevel As Single
            Dim fTrailingStopValue As Single
            Dim n2DPolyNum As Integer
            Dim nEntryBar As Integer
            Dim nEntryTradeBar As Integer
            Dim nExitBar As Integer
            Dim nExitTradeBar As Integer
            Dim nTrailingStopBar As Integer
            Dim nTrailingStopTradeBar As Integer
            Dim nTrade As Integer


            If oDP.NumRec <= 0 Then Return


            'Check for invalid stop values
            If mafParamValue(3) <= 0 AndAlso mnUnit = enuPriceUnit.enuPriceUnitATR Then Return


            'Get arrays
            If mbUseClosePrice Then
                afHigh = oDP.ArrClose()
                afLow = oDP.ArrClose()
            Else
                afHigh = oDP.ArrHigh()
                afLow = oDP.ArrLow()
            End If

            ' The index is computed from bar 0 over every bar, so the trade loops below can read
            ' it at any bar.
            If oIndicators.indTrendIntensityIndex(0, oDP.NumRec, oDP.ArrClose(), 60, 30, afTrendIntensity) = False Then Exit Sub


            ' One slot per bar; each bar inside a trade gets that bar's trail value, which the
            ' line segments read, and bars outside trades stay 0.
            ReDim afStopValue(oDP.NumRec - 1)

            ' The search starts at bar 0 and the loop ends when no trade is found or the entry
            ' trade bar is not positive.
            bHaveTrade = oSignals.GetNextTrade(0, nEntryTradeBar, nExitTradeBar, nEntryBar, nExitBar, fEntryValue, bLong)
            While bHaveTrade And nEntryTradeBar > 0
                ' Each trade anchors its own levels on its first bar.
                bHaveEntry = False
                If bLong Then
                    'Plot exit
                    For nTrade = nEntryTradeBar To nExitTradeBar
                        If bHaveEntry = False Then

                            'Update entry vals
                            Select Case mnEntryCalcOption
                                Case INSStops.enuEntryCalcOptions.UseClosePriceAfterEntryBar
                                    If nTrade <> nEntryTradeBar Then
                                        fEntryValue = oDP.Close(nTrade)
                                    End If
                                Case INSStops.enuEntryCalcOptions.UseOpenPrice
                                    fEntryValue = oDP.Open(nTrade)
                                Case INSStops.enuEntryCalcOptions.UseClosePrice
                                    fEntryValue = oDP.Close(nTrade)
                                Case INSStops.enuEntryCalcOptions.UseFilledTargetPrice
                                    fEntryValue = oDP.Low(nTrade)
                            End Select

                            ' nTrailingStopBar keeps the anchor bar where the lines start, and
                            ' nTrailingStopTradeBar will hold the first armed bar, with 0 meaning
                            ' not armed yet.
                            nTrailingStopTradeBar = 0
                            nTrailingStopBar = nTrade
                            fThresholdValue = fEntryValue - GetStop(oDP, nTrade, fEntryValue, mafParamValue(2))
                            fStop = GetStop(oDP, nTrade, fEntryValue, mafParamValue(1))
                            fTrailingStopValue = fEntryValue - fStop
                            fArmingLevel = fEntryValue + GetStop(oDP, nTrade, fEntryValue, mafParamValue(0))
                            bSignal = False
                            bHaveEntry = True

                            ' Storing the starting trail on the anchor bar makes the drawn line
                            ' begin at the anchor.
                            afStopValue(nTrade) = fTrailingStopValue
                        Else
                            fTrailingStopValue = System.Math.Max(fTrailingStopValue, afLow(nTrade) - fStop)

                            If afHigh(nTrade) > fArmingLevel Then
                                bSignal = True
                            End If

                            ' Only the first armed bar is kept; it is where the line switches from
                            ' the unarmed to the armed style.
                            If nTrailingStopTradeBar <= 0 And bSignal Then
                                nTrailingStopTradeBar = nTrade
                            End If

                            afStopValue(nTrade) = fTrailingStopValue

                            ' Segments are emitted when the low breaks the armed trail, or the
                            ' fixed stop while unarmed, or on the last data bar so a still-open
                            ' stop is drawn. Example: unarmed with a fixed stop at 92, a low of 91
                            ' emits them here.
                            If afLow(nTrade) < CSng(IIf(bSignal, fTrailingStopValue, fThresholdValue)) Or nTrade = oDP.NumRec - 1 Then
                                ' As in CalculateExit, a strong trend re-anchors on the next bar;
                                ' otherwise the loop keeps the same levels and may emit again on a
                                ' later bar.
                                If afTrendIntensity(nTrade) > 80 Then
                                    bHaveEntry = False
                                End If
                                'Record to full trade exit length if no stop signals after last exit signal (only when there is a valid trade signal)

                                If nTrailingStopTradeBar = 0 Then nTrailingStopTradeBar = nExitTradeBar


                                'plot signal to new signal
                                If bSignal Then
                                    ' The unarmed stretch runs from the anchor to the first armed
                                    ' bar and is added with type 1.
                                    PlotPolyLine(nTrailingStopBar, nTrailingStopTradeBar, afStopValue, 1, af2DPolyLinex, af2DPolyLiney, an2DPolyPoints, an2DPolyType, n2DPolyNum)
                                End If
                                'If the signal was triggered then plot until the next trade
                                If nTrailingStopTradeBar > 0 Then
                                    ' The armed stretch runs from the first armed bar to the
                                    ' current bar with type 0; when the stop was never armed, its
                                    ' start is the trade's exit bar set just above.
                                    PlotPolyLine(nTrailingStopTradeBar, nTrade, afStopValue, 0, af2DPolyLinex, af2DPolyLiney, an2DPolyPoints, an2DPolyType, n2DPolyNum)
                                End If

                                ' The fixed stop is a flat line at its level from the anchor to
                                ' the current bar, drawn with element 2 of the colour, style and
                                ' width arrays.
                                oPlot.PlotPriceLine(nTrailingStopBar, fThresholdValue, nTrade, fThresholdValue, manLineColor(2), manLineStyle(2), manLineWidth(2))

                            End If
                        End If
                    Next nTrade
                Else
                    ' This branch mirrors the long branch: levels flip sides, the trail follows
                    ' the high downward, and a re-anchor needs the index below 20.
                    For nTrade = nEntryTradeBar To nExitTradeBar
                        If bHaveEntry = False Then

                            'Update entry vals
                            Select Case mnEntryCalcOption
                                Case INSStops.enuEntryCalcOptions.UseClosePriceAfterEntryBar
                                    If nTrade <> nEntryTradeBar Then
                                        fEntryValue = oDP.Close(nTrade)
                                    End If
                                Case INSStops.enuEntryCalcOptions.UseOpenPrice
                                    fEntryValue = oDP.Open(nTrade)
                                Case INSStops.enuEntryCalcOptions.UseClosePrice
                                    fEntryValue = oDP.Close(nTrade)
                                Case INSStops.enuEntryCalcOptions.UseFilledTargetPrice
                                    fEntryValue = oDP.High(nTrade)
                            End Select

                            nTrailingStopTradeBar = 0
                            nTrailingStopBar = nTrade
                            fThresholdValue = fEntryValue + GetStop(oDP, nTrade, fEntryValue, mafParamValue(2))
                            fStop = GetStop(oDP, nTrade, fEntryValue, mafParamValue(1))
                            fTrailingStopValue = fEntryValue + fStop
                            fArmingLevel = fEntryValue - GetStop(oDP, nTrade, fEntryValue, mafParamValue(0))
                            bSignal = False
                            bHaveEntry = True

                            afStopValue(nTrade) = fTrailingStopValue
                        Else
                            fTrailingStopValue = System.Math.Min(fTrailingStopValue, afHigh(nTrade) + fStop)

                            If afLow(nTrade) < fArmingLevel Then
                                bSignal = True
                            End If

                            If nTrailingStopTradeBar <= 0 And bSignal Then
                                nTrailingStopTradeBar = nTrade
                            End If

                            afStopValue(nTrade) = fTrailingStopValue

                            ' The short exit test uses the high against the armed trail, or
                            ' against the fixed stop while unarmed, or fires on the last data bar.
                            If afHigh(nTrade) > CSng(IIf(bSignal, fTrailingStopValue, fThresholdValue)) Or nTrade = oDP.NumRec - 1 Then
                                If afTrendIntensity(nTrade) < 20 Then
                                    bHaveEntry = False
                                End If
                                If nTrailingStopTradeBar = 0 Then nTrailingStopTradeBar = nExitTradeBar


                                'plot signal to new signal
                                If bSignal Then
                                    PlotPolyLine(nTrailingStopBar, nTrailingStopTradeBar, afStopValue, 1, af2DPolyLinex, af2DPolyLiney, an2DPolyPoints, an2DPolyType, n2DPolyNum)
                                End If
                                'If the signal was triggered then plot until the next trade
                                If nTrailingStopTradeBar > 0 Then
                                    PlotPolyLine(nTrailingStopTradeBar, nTrade, afStopValue, 0, af2DPolyLinex, af2DPolyLiney, an2DPolyPoints, an2DPolyType, n2DPolyNum)
                                End If

                                oPlot.PlotPriceLine(nTrailingStopBar, fThresholdValue, nTrade, fThresholdValue, manLineColor(2), manLineStyle(2), manLineWidth(2))

                            End If
                        End If
                    Next nTrade
                End If

                ' The next search starts from this trade's entry bar.
                bHaveTrade = oSignals.GetNextTrade(nEntryBar, nEntryTradeBar, nExitTradeBar, nEntryBar, nExitBar, fEntryValue, bLong)
            End While

            'Plot..

            PlotPriceMultiPolyLine(oPlot, 0, oDP.NumRec - 1, af2DPolyLinex, af2DPolyLiney, an2DPolyPoints, an2DPolyType, n2DPolyNum, manLineColor, manLineStyle, manLineWidth)

        Catch exc As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace + ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Describes the arming, trailing and fixed distances (parameters 0 to 2) with a word for the
    ''' unit, leaving out the ATR period count. When an exception is caught and logged, the property
    ''' returns Nothing.
    ''' </summary>
    Public Overrides ReadOnly Property Summary() As String
        Get
            Dim sNativeStackInfo As String = String.Empty
            Try
                Select Case mnUnit
                    Case enuPriceUnit.enuPriceUnitPoints
                        Return "RS1I Stop with a threshold of " & mafParamValue(0).ToString() & " points, a Trailing stop of " & mafParamValue(1).ToString() & " points, and a Fixed stop of " & mafParamValue(2).ToString() & " points."
                    Case enuPriceUnit.enuPriceUnitPercent
                        Return "RS1I Stop with a threshold of " & mafParamValue(0).ToString() & " percent, a Trailing  stop of " & mafParamValue(1).ToString() & " percent, and a Fixed stop of " & mafParamValue(2).ToString() & " percent."
                    Case enuPriceUnit.enuPriceUnitATR
                        Return "RS1I Stop with a threshold of " & mafParamValue(0).ToString() & " ATR, a Trailing stop of " & mafParamValue(1).ToString() & " ATR,  and a Fixed stop of " & mafParamValue(2).ToString() & " ATR."
                    Case enuPriceUnit.enuPriceUnitPip
                        Return "RS1I Stop with a threshold of " & mafParamValue(0).ToString() & " PIP, a Trailing stop of " & mafParamValue(1).ToString() & " PIP,  and a Fixed stop of " & mafParamValue(2).ToString() & " PIP."
                    Case Else
                        Return "RS1I Stop with a threshold of " & mafParamValue(0).ToString() & ", a Trailing stop of " & mafParamValue(1).ToString() & ", and a Fixed stop of " & mafParamValue(2).ToString() & "."
                End Select

            Catch exc As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
                modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace + ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, False)
            End Try
        End Get
    End Property
End Class
