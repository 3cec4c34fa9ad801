Imports System.Math
Imports DrasaDex
Imports OTUtility2016
''' <summary>
''' Plots the rolling correlation of the two legs' closing prices over a period taken from parameter
''' 0. It draws nothing unless the data range is a pair-trader range.
''' </summary>
Public NotInheritable Class CPairCorrelation
    Inherits CIndicatorBase

    Public Sub New()
        Name = "Pair Correlation" : ShortName = "PairCorrelation"
        AddParameter("Period", enuParamType.enuParamTypeInteger, 20)
        AddParameter("Normalized", enuParamType.enuParamTypeBoolean, 0)
        AddLine("Correlation", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

    ''' <summary>
    ''' Parameter 0 is the period. A window of one bar has no spread, so periods below 2 are
    ''' rejected. The early exit returns the default False along with the message.
    ''' </summary>
    Public Overrides Function ValidParameters(ByRef sErrorDescription As String) As Boolean
        Const sPROC_NAME As String = "ValidParameters"
        Dim sNativeStackTrace As String = String.Empty

        Try
            If ParameterValue(0) < 2 Then
                sErrorDescription = "Period must be greater than one (1)."
                Exit Function
            End If
            Return True
        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            ' Filter out and handle any native (C++) exceptions
            modOTError.LogError(e, Err.Number, Err.Description,
            e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Function

    ''' <summary>
    ''' Plots only. No array is passed in, so the values are not handed back.
    ''' </summary>
    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
        Const sPROC_NAME As String = "Plot"
        Dim sNativeStackTrace As String = String.Empty

        Try
            PlotIndicator(oDP, Nothing, oIndicators, oPlot, True)
        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            ' Filter out and handle any native (C++) exceptions
            modOTError.LogError(e, Err.Number, Err.Description,
            e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Sub

    ''' <summary>
    ''' Long and short filters get one shared series. They are not separate arrays.
    ''' </summary>
    Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, _
                                                  ByVal oIndicators As CIndicatorLibBase, _
                                                  ByRef afLongIndicator() As Single, _
                                                  ByRef afShortIndicator() As Single, _
                                                  ByRef bSeperateArrays As Boolean) As Boolean
        Const sPROC_NAME As String = "GetEntryFilterData"
        Dim sNativeStackTrace As String = String.Empty

        Try
            bSeperateArrays = False
            If Not PlotIndicator(oDP, afLongIndicator, oIndicators, Nothing, False) Then Exit Function
            ' Both ByRef outputs now point at the same array instance, so a change through one is
            ' seen through the other.
            afShortIndicator = afLongIndicator
            GetEntryFilterData = True
        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            ' Filter out and handle any native (C++) exceptions
            modOTError.LogError(e, Err.Number, Err.Description,
            e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Function

    ''' <summary>
    ''' Returns False, without touching afIndicator, when the range is not a pair range, the range
    ''' is empty, the period is below 2 or not smaller than NumRec, or either leg has no records.
    ''' </summary>
    Private Function PlotIndicator(ByVal oDP As CNSDPBase, _
                           ByRef afIndicator() As Single, _
                           ByVal oIndicators As CIndicatorLibBase, _
                           ByVal oPlot As CSystemPlotBase, _
                           ByVal bShouldPlot As Boolean) As Boolean
        Const sPROC_NAME As String = "PlotIndicator"

        If Not oDP.IsPairTrader Then Exit Function
        If oDP.NumRec <= 0 Then Exit Function

        ' iStartBar is never assigned, so it stays 0 and the calculation always starts at the
        ' first bar.
        Dim iPeriod As Integer
        Dim iStartBar As Integer
        Dim bRetVal As Boolean
        Dim tsDateIndFinalized As DateTime
        Dim iLastBar As Integer

        'Get values for input parameters
        iPeriod = ParameterValue(0)

        'Don't do anything if there are not enough records for the period
        If iPeriod >= oDP.NumRec OrElse iPeriod < 2 Then Exit Function

        'Determine the end points for the indicators
        iLastBar = oDP.NumRec
        tsDateIndFinalized = oDP.Date(0)

        'Determine last bar on the right of the current data range
        'which will be always finalized (To work correctly with real time data the last bar
        'on the right might not be finalized)
        Dim tsDateLastValueUsedInInd As DateTime = oDP.Date(iLastBar - 1)


        'Perform therequested calculation. Each call will calculate and store the
        'values starting from the input bar during 'iLength' bars.

        'NOTE: The indicator array length could be longer that the current datarange 
        'But the indicator will end in the current datarange last bar

        'Verify data to calculate indicator exists
        If oDP.PairDP1.NumRec = 0 OrElse oDP.PairDP2.NumRec = 0 Then Exit Function

        ' A nonzero parameter 1 selects the normalized correlation. Zero selects the plain one.
        ' Both get the same inputs.
        If ParameterValue(1) <> 0.0F Then
            bRetVal = oIndicators.indCorrelationNormalized(iStartBar, iLastBar, oDP.PairDP1.ArrClose, oDP.PairDP2.ArrClose, iPeriod, afIndicator)
        Else
            bRetVal = oIndicators.indCorrelation(iStartBar, iLastBar, oDP.PairDP1.ArrClose, oDP.PairDP2.ArrClose, iPeriod, afIndicator)
        End If

        If bRetVal = True Then
            'Fix end of data issue when the indicator array is shorter than the data ranges
            'Occurs sometimes with intraday and append intraday data + Update current tick
            If afIndicator.Length < oDP.NumRec Then

                ' Preserve keeps the computed values and grows the array to one slot per bar of
                ' the data range. Callers can then index every bar.
                Dim nCalcLen As Integer = afIndicator.Length
                ReDim Preserve afIndicator(0 To oDP.NumRec - 1)

                Dim i1 As Integer
                For i1 = nCalcLen To oDP.NumRec - 1
                    afIndicator(i1) = Single.MinValue

                    If i1 > 0 Then
                        If i1 + 1 = oDP.NumRec Then
                            afIndicator(i1) = afIndicator(i1 - 1)
                        End If
                    End If
                Next i1
            End If


            'afIndicator contains the calculated output curve
            '0 based to PlotBase1 but 1 based for PlotBase2
            If bShouldPlot And oPlot IsNot Nothing Then
                'NOTE: Paint the indicator up to the end of the data range(LastRefBar--oDP.NumRec-1)
                'Do not paint the entire indicator array because it might be longer than the current range

                Dim i As Integer
                ' The bands are fixed at -1 and 1, the full range of a correlation. The scale
                ' therefore stays constant instead of following the data.
                Dim afLow(0 To oDP.NumRec - 1) As Single
                Dim afHigh(0 To oDP.NumRec - 1) As Single

                For i = 0 To oDP.NumRec - 1
                    afLow(i) = -1
                    afHigh(i) = 1
                Next i

                Const iCOLOR As Integer = 0
                Const iSTYLE As Integer = 0
                ' Plotting starts at iStartBar + iPeriod, which skips the bars before the first
                ' full window. For example, a period of 20 starts the line at bar 20.
                Const iWIDTH As Integer = 0

                '0 based
                oPlot.PlotFullIndicator(iStartBar + iPeriod, iLastBar + iStartBar - 1, _
                afIndicator, manLineColor(iCOLOR), manLineStyle(iSTYLE), manLineWidth(iWIDTH), afLow, afHigh)

                'Keep the anchor values and autoscale in the PF Chart
                oPlot.PlotFullScaleAuto(afLow, afHigh)

            End If 'Plot indicator
        End If
        ' Reports the calculation result whether or not anything was drawn.
        PlotIndicator = bRetVal

    End Function


End Class
