Option Explicit On

Imports DrasaDex

' The trade-plan side of a strategy: a plan's orders traded on the bars (the working state of one plan: CTradePlanData).
Public Class CBlockTradePlans

    ' The contract of the option an order of a plan trades at the bar nRec, with the history of the underlying's
    ' option data; Nothing when the order names no option or the underlying has no option data.
    Public Shared Function CreateOptionContractInOrder(ByVal oOrder As ITradePlanOrder, ByVal oDP As CNSDPBase, ByVal nRec As Integer) As IOptionContract
        Dim oOption As IOption = oOrder.GetOptionContract(oDP, nRec)
        If oOption Is Nothing OrElse oDP.OptionData Is Nothing Then Return Nothing
        Dim colCall As New SortedList(Of Date, IOption())
        Dim colPut As New SortedList(Of Date, IOption())
        If oOption.Call Then colCall.Add(oOption.ExpirationDate, {oOption}) Else colPut.Add(oOption.ExpirationDate, {oOption})
        oDP.OptionData.LoadHistChain(colCall, colPut)
        Return oDP.OptionData.GetHistOptionContract(oOption.Symbol)
    End Function

End Class
