Imports DrasaDex
Imports Editor

' An active tradeplan of the broker (Broker.Tradeplans) with the open position of its symbol.
Public Class TradeplanObject
    <CLSCompliant(False)> Public Const _CATEGORY As String = "Tradeplan Object"
    Private Const _NAMESPACE As String = "oTradeplan"

    Private moTradeplan As ITradePlan
    Private moPosition As PositionObject

    Public Sub New(ByVal oTradeplan As ITradePlan, ByVal oPosition As PositionObject)
        ' The position is stored as given: it is not taken from the tradeplan, and nothing here
        ' checks that it belongs to the tradeplan's symbol or that either argument is non-Nothing.
        moTradeplan = oTradeplan : moPosition = oPosition
    End Sub

    <COTLanguageFunctions()> <CProperty("Symbol", "", _CATEGORY, sNamespace:=_NAMESPACE)>
    Public ReadOnly Property Symbol() As String
        Get
            ' Symbol and Country are read from the tradeplan on every access rather than copied at
            ' construction, so a Nothing tradeplan fails here instead of in the constructor.
            Return moTradeplan.Symbol
        End Get
    End Property

    <COTLanguageFunctions()> <CProperty("Country", "", _CATEGORY, sNamespace:=_NAMESPACE)>
    Public ReadOnly Property Country() As String
        Get
            Return moTradeplan.Country
        End Get
    End Property

    <COTLanguageFunctions()> <CProperty("Position", "", _CATEGORY, sNamespace:=_NAMESPACE)>
    Public ReadOnly Property Position() As PositionObject
        Get
            ' Returns exactly the object passed to the constructor, including Nothing.
            Return moPosition
        End Get
    End Property
End Class
