' Implements a profit-target exit. It closes a position on the first bar where the close crosses a
' simple moving average, built from the period parameter and the High field. CalculateExit fetches
' that average through GetMovingAvg, then scans from the entry bar up to the exit bar already set
' in tExitInfo. Plot draws nothing, and Summary returns a fixed label.
Option Strict On
Option Explicit On

Imports DrasaDex
Imports OTIndicators2016
Imports System.Security.Permissions

Public Class CRS1ProfitTargetStop
    Inherits CStopBase

    Public Sub New()
        Name = "RS1 Profit Target Stop" : ShortName = "RS1PT"
        AddParameter("Periods", enuParamType.enuParamTypeInteger, 10)
    End Sub

    ''' <summary>
    ''' A long exits on the first close above the average and a short on the first close below it.
    ''' If nExitBar is still 0 the loop does not run, because lEntryRec is at least 1 by then; in
    ''' that case the record is only marked active.
    ''' </summary>
    Public Overrides Sub CalculateExit(ByVal bLong As Boolean, ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal lEntryRec As Integer, ByVal fEntryPrice As Single, ByVal bCloseThruStop As Boolean, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short, ByRef tExitInfo As INSStops.TypeExitInfo)
        Dim sNativeStackInfo As String = String.Empty
        Try

            Dim afClose() As Single
            Dim afMovingAvg() As Single = Nothing
            Dim i As Integer
            Dim nParam As Integer

            'Get params
            nParam = CInt(ParameterValue(0))
            ' Needs more bars than the period count; e.g. 10 periods need at least 11 bars.
            If oDP.NumRec <= nParam Then Exit Sub

            'Valid entry record?
            If lEntryRec <= 0 Then Exit Sub

            afClose = oDP.ArrClose()
            GetMovingAvg(oDP, nParam, afMovingAvg)

            'Normalize entry bar so that WAM will work
            If lEntryRec < nParam Then lEntryRec = nParam

            'Set flag
            tExitInfo.bActive = True

            If bLong Then
                'Look for exit
                For i = lEntryRec To tExitInfo.nExitBar
                    If afClose(i) > afMovingAvg(i) Then
                        tExitInfo.nExitBar = i
                        tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                        Exit Sub
                    End If
                Next i
            Else
                'Look for exit
                For i = lEntryRec To tExitInfo.nExitBar
                    If afClose(i) < afMovingAvg(i) Then
                        tExitInfo.nExitBar = i
                        tExitInfo.nSigExit = enuStops.enuStopSystemDefined
                        Exit Sub
                    End If
                Next i
            End If

        Catch exc As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace + ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, False)
        End Try
    End Sub

    ''' <summary>
    ''' Asks the data provider, cast to COTDPBase, for a simple moving-average calculation. The
    ''' arguments are the period count and the High field, and the first single array of the result
    ''' becomes the average series.
    ''' </summary>
    Private Shared Sub GetMovingAvg(ByVal oDP As CNSDPBase, ByVal nParam As Integer, ByRef afMovAvg() As Single)

        Dim oCalc As CCalculationsBase

        oCalc = CType(oDP, COTDPBase).GetDPCalculation(enuDPCalculationType.enuDPCalculationTypeSimpleMovAvg, enuTerm.enuTermLong, New Single() {nParam, CType(enuDPField.High, Single)})

        afMovAvg = oCalc.ArraySingleData(0)

    End Sub
    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oSignals As CSignalsBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotBase, ByVal anLongAdvisor() As Short, ByVal anShortAdvisor() As Short)
        Dim sNativeStackInfo As String = String.Empty
        Try


        Catch exc As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
            modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace + ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, False)
        End Try
    End Sub


    Public Overrides ReadOnly Property Summary() As String
        Get
            Dim sNativeStackInfo As String = String.Empty
            Try
                ' If an exception is caught and logged, the property returns Nothing.
                Return "RS1PT Stop"
            Catch exc As Exception When modOTError.FilterNativeException(Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStackInfo)
                modOTError.LogError(exc, Err.Number, Err.Description, exc.StackTrace + ControlChars.NewLine & ControlChars.NewLine & "NATIVE EXCEPTION INFO/STACK:" & ControlChars.NewLine & sNativeStackInfo, False)
            End Try
        End Get
    End Property
End Class
