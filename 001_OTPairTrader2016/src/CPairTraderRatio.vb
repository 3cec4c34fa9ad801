' Exposes the data provider's pair ratio series both as an entry filter and as a single plotted
' line. GetEntryFilterData reads oDP.ArrPairRatio and returns False for non-pair data or a missing
' or empty ratio array. Plot reuses GetEntryFilterData to get the ratios and then passes them to
' PlotRatio. PlotRatio builds a narrow band around each value and uses it both to draw the line
' and to set the chart scale.
Imports System.Math
Imports DrasaDex
Imports OTUtility2016
Public Class CPairTraderRatio
    Inherits CIndicatorBase

    Public Sub New()
        Name = "Pair Trader Ratio" : ShortName = "PairTraderRatio"
        AddLine("Ratio", &HFF0000, enuLineStyle.enuLineStyleSolid, 1)
    End Sub

    Public Overrides Function GetEntryFilterData(ByVal oDP As CNSDPBase, _
                                                  ByVal oIndicators As CIndicatorLibBase, _
                                                  ByRef afLongIndicator() As Single, _
                                                  ByRef afShortIndicator() As Single, _
                                                  ByRef bSeperateArrays As Boolean) As Boolean
        Const sPROC_NAME As String = "GetEntryFilterData"
        Dim sNativeStackTrace As String = String.Empty

        Try
            If Not oDP.IsPairTrader Then
                GetEntryFilterData = False
                Exit Function
            End If

            'Get the ratio values
            Dim afRatioValues() As Single = oDP.ArrPairRatio
            ' A Nothing or zero-length ratio array returns False, so Plot skips drawing and the
            ' caller gets no filter data.
            If afRatioValues Is Nothing OrElse afRatioValues.Length = 0 Then
                GetEntryFilterData = False
                Exit Function
            End If

            ' Both outputs refer to the same array, which is why bSeperateArrays is set to False.
            afLongIndicator = afRatioValues
            afShortIndicator = afRatioValues
            bSeperateArrays = False
            Return True
        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            ' Filter out and handle any native (C++) exceptions
            modOTError.LogError(e, Err.Number, Err.Description,
            e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Function

    Public Overrides Sub Plot(ByVal oDP As CNSDPBase, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase, ByVal oSignals As CVoteLineBase)
        Const sPROC_NAME As String = "Plot"
        Dim sNativeStackTrace As String = String.Empty

        Try
            Dim afRatios() As Single
            Dim bSeperateArrays As Boolean

            ' The same local is passed for both ByRef outputs, so afterwards afRatios holds the
            ' ratio array. PlotRatio runs only when a usable array came back.
            If GetEntryFilterData(oDP, oIndicators, afRatios, afRatios, bSeperateArrays) Then
                PlotRatio(afRatios, oIndicators, oPlot)
            End If
        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            ' Filter out and handle any native (C++) exceptions
            modOTError.LogError(e, Err.Number, Err.Description,
            e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Sub

    Public Sub PlotRatio(ByVal afRatio() As Single, ByVal oIndicators As CIndicatorLibBase, ByVal oPlot As CSystemPlotExBase)
        Const sPROC_NAME As String = "PlotRatio"
        Dim sNativeStackTrace As String = String.Empty

        Try
            If afRatio Is Nothing Then
                Exit Sub
            End If

            Dim i As Integer
            ' The band arrays match the ratio array in length and index, one entry per bar.
            Dim afRatiosHigh(0 To afRatio.Length - 1) As Single
            Dim afRatiosLow(0 To afRatio.Length - 1) As Single

            For i = 0 To afRatio.Length - 1
                ' For a positive ratio this gives a band of plus or minus 0.001 percent around the
                ' value. For example, 2.0 gives a high of 2.00002 and a low of 1.99998, so the
                ' plot and autoscale never get equal low and high values.
                afRatiosHigh(i) = afRatio(i) * 1.00001
                afRatiosLow(i) = afRatio(i) * 0.99999
            Next

            'Plot the Ratio
            With oPlot
                .PlotFullIndicator(0, afRatio.Length - 1, _
                                    afRatio, _
                                manLineColor(0), manLineStyle(0), manLineWidth(0), _
                                    afRatiosLow, _
                                    afRatiosHigh)

                .PlotFullScaleAuto(afRatiosLow, afRatiosHigh)
            End With

        Catch e As Exception When modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers, sNativeStackTrace)
            modOTError.LogError(e, Err.Number, Err.Description, e.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sNativeStackTrace, False)
        End Try
    End Sub

End Class
