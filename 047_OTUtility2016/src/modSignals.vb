Option Explicit On

Imports DrasaDex

' The codes a voted signal (enuSignals bits) is stored under in the focus list and the symbol's _SIG fields.
Public Module modSignals

    ''' <summary>
    ''' Every stored code is zero or negative; MaskSignal maps a vote's bits onto one of them.
    ''' </summary>
    Public Enum enuSignal
        OTNeutral = 0
        OTLong = -1
        OTShort = -2
        OTExitLong = -3
        OTExitShort = -4
        OTReinforcingLong = -5
        OTReinforcingShort = -6
        OTPendingLong = -7
        OTPendingShort = -8
        OTPendingExit = -9
        ' a signal that no longer holds on the last bar (041 ctlSID)
        OTUnderPerformer = -10
    End Enum

    ' TSTATS.SigType
    Public Enum enuSignalType
        sigNeutral = 0
    End Enum

    ''' <summary>
    ''' Tests the bits in a fixed order and returns on the first match, so exit outranks
    ''' reinforcing, reinforcing outranks long or short, and those outrank pending: a vote with both
    ''' the long and pending-short bits gives OTLong.
    ''' </summary>
    Public Function MaskSignal(ByVal lSig As Integer, ByVal nDaysInSig As Integer) As Integer
        ' An exit carrying the short bit becomes OTExitShort; any other exit becomes OTExitLong.
        If (lSig And enuSignals.enuSignalsExit) <> 0 Then Return If((lSig And enuSignals.enuSignalsShort) <> 0, enuSignal.OTExitShort, enuSignal.OTExitLong)
        If (lSig And enuSignals.enuSignalsReinforcingLong) <> 0 Then Return enuSignal.OTReinforcingLong
        If (lSig And enuSignals.enuSignalsReinforcingShort) <> 0 Then Return enuSignal.OTReinforcingShort
        ' Trading bits map to the same code as the plain direction bits.
        If (lSig And (enuSignals.enuSignalsLong Or enuSignals.enuSignalsTradingLong)) <> 0 Then Return enuSignal.OTLong
        If (lSig And (enuSignals.enuSignalsShort Or enuSignals.enuSignalsTradingShort)) <> 0 Then Return enuSignal.OTShort
        If (lSig And enuSignals.enuSignalsPendingLong) <> 0 Then Return enuSignal.OTPendingLong
        If (lSig And enuSignals.enuSignalsPendingShort) <> 0 Then Return enuSignal.OTPendingShort
        If (lSig And enuSignals.enuSignalsPendingExit) <> 0 Then Return enuSignal.OTPendingExit
        Return enuSignal.OTNeutral
    End Function

    ' The signal a bar's vote gives; pending signals count only on the current (unfinished) bar.
    Public Function ConvertSignalToSignalEnum(ByVal lSig As Integer, ByVal bCurrent As Boolean) As enuSignals
        ' The array order is the precedence, and the first bit found is returned alone, so a vote
        ' with exit and long bits set yields enuSignalsExit.
        For Each nSignal As enuSignals In {enuSignals.enuSignalsExit, enuSignals.enuSignalsReinforcingLong, enuSignals.enuSignalsReinforcingShort, enuSignals.enuSignalsLong, enuSignals.enuSignalsShort,
                                           enuSignals.enuSignalsTradingLong, enuSignals.enuSignalsTradingShort}
            If (lSig And nSignal) <> 0 Then Return nSignal
        Next
        ' With bCurrent False, a vote holding only pending bits falls through to enuSignalsNone.
        If bCurrent Then
            For Each nSignal As enuSignals In {enuSignals.enuSignalsPendingExit, enuSignals.enuSignalsPendingLong, enuSignals.enuSignalsPendingShort}
                If (lSig And nSignal) <> 0 Then Return nSignal
            Next
        End If
        Return enuSignals.enuSignalsNone
    End Function

End Module
