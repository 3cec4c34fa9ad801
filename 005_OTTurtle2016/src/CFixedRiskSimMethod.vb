' Sizes a position so that a fixed percentage of current equity is at risk, with risk per unit set
' by an ATR multiple. CalculateInvestment finds the entry bar from the first order's date. It gets
' the per-unit risk from CalculateRisk and divides the equity at risk by it, truncating to whole
' units. It returns zero when the entry date is not in the data or the symbol type has no risk
' rule.
Imports System.Runtime.InteropServices
Imports DrasaDex

Public Class CFixedRiskSimMethod
    Inherits CSimulationMethodBase

    Public Sub New()
        Name = "Turtle Fixed Risk" : ShortName = "Fixed Risk"
        AddParameter("Risk Per Trade (% of Equity)", enuParamType.enuParamTypeFloat, 2)
        AddParameter("ATR Multiplier", enuParamType.enuParamTypeFloat, 2)
        AddParameter("ATR Periods", enuParamType.enuParamTypeInteger, 20)
    End Sub

    'PARAMETERS
    ' [0] Percentage Risk Per Trade (% of Equity)
    ' [1] ATR Multiplier to Calculate Risk Per Unit
    ' [2] Number of ATR Periods to Use

    Public Overrides Function CalculateInvestment(ByVal oDP As CNSDPBase, ByVal oParameters As CEquityParameters, ByVal oEquityRunDetails As CEquityRunDetails, ByVal aoEquityOrder() As CEquityOrder, ByVal dMargin As Double, ByVal aoAllEquityOrder() As CEquityOrder) As Double

        Dim dInvestment As Double
        Dim sExInfo As String = String.Empty

        Try
            Dim fRisk As Single
            Dim lEntryRec As Integer

            ' A negative record means the order date is not in the data, so no position is sized.
            lEntryRec = oDP.FindRecordByDate(aoEquityOrder(0).dDate)
            If lEntryRec < 0 Then
                dInvestment = 0
                GoTo ProcExit
            End If

            ' Parameter 2 (ATR periods) goes first and parameter 1 (multiplier) second, matching
            ' CalculateRisk's signature rather than the parameter order.
            fRisk = CalculateRisk(oDP, lEntryRec, Me.ParameterValue(2), Me.ParameterValue(1))
            If fRisk = 0 Then
                dInvestment = 0
                GoTo ProcExit
            End If

            ' Example: equity 100000, risk 2, per-unit risk 5 gives 100000*2/(100*5) = 400 units,
            ' and Fix drops any fraction.
            dInvestment = Fix((oEquityRunDetails.dCurrentEquity * Me.ParameterValue(0)) / (100 * fRisk))

        Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
        End Try

' An exception caught before sizing leaves dInvestment at its default of zero.
ProcExit:
        CalculateInvestment = dInvestment

    End Function

    Private Function CalculateRisk(ByVal oDP As CNSDPBase, ByVal nEntryRec As Integer, ByVal nATRPeriods As Integer, ByVal fATRs As Single) As Single

        'Calculates risk per unit (e.g. per share if underlying is shares, per Euro, per pound, per lead futures contract etc.)
        Dim fRisk As Single

        ' ATR is read at nEntryRec - 1, the bar before entry. Forex and futures scale it by
        ' PriceFactor.
        If oDP.SymbolType = enuSymbolType.enuSymbolTypeStock Or oDP.SymbolType = enuSymbolType.enuSymbolTypeCommodity Then
            'Underlying is shares
            fRisk = oDP.ATREx(nEntryRec - 1, nATRPeriods) * fATRs
        ElseIf oDP.SymbolType = enuSymbolType.enuSymbolTypeForex Or oDP.SymbolType = enuSymbolType.enuSymbolTypeFuture Then
            'Underlying is based on points
            fRisk = oDP.ProfitData.PriceFactor * fATRs * oDP.ATREx(nEntryRec - 1, nATRPeriods)
        Else
            fRisk = 0
        End If

        CalculateRisk = fRisk

    End Function

    Public Overrides ReadOnly Property PositionUnit() As enuPositionUnit
        Get
            Dim sExInfo As String = String.Empty

            Try
                PositionUnit = enuPositionUnit.enuShares
            Catch ex As Exception When FilterNativeException(Marshal.GetExceptionPointers(), sExInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sExInfo, False)
            End Try

        End Get
    End Property

End Class
