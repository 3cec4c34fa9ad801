Option Strict Off
Option Explicit On

Imports DrasaDex

''' <summary>
''' Holds fitness types with a deviation per type, plus the overall fitness and deviation.
''' </summary>
Public Class CStatistics

    Public Enum enuFitnessType
        enuPPT = 0
        enuHR
        enuROI
        enuROIWDD
        enuAvgWin
        enuAvgWinAvgLoss
        enuProfitFactor
        ''' <summary>
        ''' enuEnd follows the last type, so its value, 7, equals the number of fitness types and
        ''' can bound a loop.
        ''' </summary>
        enuEnd
    End Enum

    Public moBTEquityStatistics As CEquityStatistics
    Public moFTEquityStatistics As CEquityStatistics

    Public mtSettings As TypeAnalyzeSettings

    Public moEquityParameters As CEquityParameters

    Public mfDeviationROIWDD As Single
    Public mfDeviationROI As Single
    Public mfDeviationPPT As Single
    Public mfDeviationHR As Single
    Public mfDeviationAvgWin As Single
    Public mfDeviationAvgWinAvgLoss As Single
    Public mfDeviationProfitFactor As Single

    Public mfFitness As Single
    Public mfDeviation As Single

    ' Display a time difference in seconds as a description. In other words, takes, e.g. 630 seconds and produes 10 minutes and 30 seconds.
    Friend Shared Function CompletionTimeSecondsToString(dblSecondsCount As Double) As String

        Dim nMinutesCount As Double
        Dim nDaysCount As Double

        ' Worked example: 3725 seconds gives 62 minutes, 1 hour, 5 seconds and 2 remaining
        ' minutes, so "1 hour, 2 minutes and 5 seconds".
        nMinutesCount = Math.Floor(dblSecondsCount / 60)

        ' Get the number of hours
        nDaysCount = Math.Floor(nMinutesCount / 60)

        ' Get the number of seconds remaining.
        Dim nSecondsCount As Integer = dblSecondsCount Mod 60

        ' Get the number of minutes remaining.
        Dim nHoursCount As Integer = (nMinutesCount Mod 60)

        Dim sDescription As String

        ' There are anything _up to_ x minutes and y seconds remaining.
        If (nDaysCount > 0) Then
            sDescription = TL(CStr(nDaysCount) & " hour" & CStr(IIf(nDaysCount <> 1, "s", "")) & ", ")
        End If

        ' Minutes are shown whenever hours are, even if zero, so 3600 gives "1 hour, 0 minutes and
        ' 0 seconds".
        If (nDaysCount > 0) Or (nHoursCount > 0) Then
            sDescription = sDescription & TL(CStr(nHoursCount) & " minute" & CStr(IIf(nHoursCount <> 1, "s", "")) & " and ")
        End If

        ' The seconds remaining is added every time.
        sDescription = sDescription & TL(CStr(nSecondsCount) & " second" & CStr(IIf(nSecondsCount <> 1, "s", "")))

        CompletionTimeSecondsToString = sDescription

    End Function

    ' Display a time difference in minutes as a description. In other words, takes, e.g. 6300 minutes and produes 4 days, 8 hours and 30 minutes.
    Friend Shared Function CompletionTimeMinutesToString(dblMinutesCount As Double) As String

        Dim nHoursCount As Double
        Dim nDaysCount As Double

        ' Worked example: 6330 minutes gives 105 hours, 4 days, 30 minutes and 9 remaining hours,
        ' so "4 days, 9 hours and 30 minutes".
        nHoursCount = Math.Floor(dblMinutesCount / 60)

        ' Get the number of days
        nDaysCount = Math.Floor(nHoursCount / 24)

        ' Get the number of minutes remaining.
        Dim nMinutesCount As Integer = dblMinutesCount Mod 60

        ' Get the number of hours remaining.
        Dim nRemainingHoursCount As Double = nHoursCount Mod 24

        Dim sDescription As String

        ' There are anything _up to_ x days, y hours and z minutes remaining.
        If (nDaysCount > 0) Then
            sDescription = TL(CStr(nDaysCount) & " day" & CStr(IIf(nDaysCount <> 1, "s", "")) & ", ")
        End If

        ' Hours are shown whenever days are, even if zero, so 1440 gives "1 day, 0 hours and 0
        ' minutes".
        If (nDaysCount > 0) Or (nRemainingHoursCount > 0) Then
            sDescription = sDescription & TL(CStr(nRemainingHoursCount) & " hour" & CStr(IIf(nRemainingHoursCount <> 1, "s", "")) & " and ")
        End If

        ' The minutes remaining is added every time.
        sDescription = sDescription & TL(CStr(nMinutesCount) & " minute" & CStr(IIf(nMinutesCount <> 1, "s", "")))

        CompletionTimeMinutesToString = sDescription

    End Function

End Class
