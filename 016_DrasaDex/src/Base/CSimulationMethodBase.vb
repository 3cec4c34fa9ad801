' A position-sizing method of the portfolio simulation.
Public MustInherit Class CSimulationMethodBase
    Inherits CPlottableBase

    ''' <summary>
    ''' Each subclass works out an order's investment from series, settings, run details, orders and
    ''' margin.
    ''' </summary>
    Public MustOverride Function CalculateInvestment(oDP As CNSDPBase, oParameters As CEquityParameters, oEquityRunDetails As CEquityRunDetails, aoEquityOrder() As CEquityOrder, dMargin As Double, aoAllEquityOrder() As CEquityOrder) As Double
    ''' <summary>
    ''' The unit each subclass sizes positions in.
    ''' </summary>
    Public MustOverride ReadOnly Property PositionUnit As enuPositionUnit

End Class
