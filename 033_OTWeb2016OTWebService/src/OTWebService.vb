Imports System.Web.Services
Imports System.Web.Services.Protocols

' The SOAP 1.1 client of the maker's customer and trading web service (namespace http://fenvelio.com/), for the
' operations COTWeb uses. ByRef parameters travel both ways, as the service's in/out values.
<WebServiceBinding(Name:="OTWebServiceSoap", [Namespace]:="http://fenvelio.com/")>
Public Class OTWebService
	Inherits SoapHttpClientProtocol

	''' <summary>
	''' SOAPAction of every operation is NS followed by the operation name. NS is also the request
	''' and response element namespace, so it must equal the WebServiceBinding namespace and the
	''' data types' XmlType namespace.
	''' </summary>
	Private Const NS As String = "http://fenvelio.com/"

	''' <summary>
	''' When no address is configured, Url is left as SoapHttpClientProtocol sets it, so an empty
	''' OTWebServiceUrl setting does not override the base class value.
	''' </summary>
	Public Sub New(sUrl As String)
		If Not String.IsNullOrEmpty(sUrl) Then Url = sUrl
	End Sub

	''' <summary>
	''' Invoke returns the result first, then each ByRef parameter in declaration order: r(0) is the
	''' Boolean result and r(1) to r(3) are the customer number, name and key list. The incoming
	''' ByRef values are sent as well.
	''' </summary>
	<SoapDocumentMethod(NS & "GetCustInfo", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
	Public Function GetCustInfo(sNirvanaID As String, sNirvanaPW As String, ByRef nCustNum As Integer, ByRef sName As String, ByRef asCDKeys() As String) As Boolean
		Dim r = Invoke("GetCustInfo", New Object() {sNirvanaID, sNirvanaPW, nCustNum, sName, asCDKeys})
		nCustNum = CInt(r(1)) : sName = CStr(r(2)) : asCDKeys = CType(r(3), String())
		Return CBool(r(0))
	End Function

	''' <summary>
	''' r(0) is the Integer result and r(1) is the item-code array written back into anItemCodes.
	''' </summary>
	<SoapDocumentMethod(NS & "GetRegList", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
	Public Function GetRegList(sNirvanaID As String, sNirvanaPW As String, ByRef anItemCodes() As Integer) As Integer
		Dim r = Invoke("GetRegList", New Object() {sNirvanaID, sNirvanaPW, anItemCodes})
		anItemCodes = CType(r(1), Integer())
		Return CInt(r(0))
	End Function

	''' <summary>
	''' With no ByRef parameters, the response holds only the result, read from element 0.
	''' </summary>
	<SoapDocumentMethod(NS & "CurrentClubMember", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
	Public Function CurrentClubMember(sNirvanaID As String, sNirvanaPW As String) As Boolean
		Return CBool(Invoke("CurrentClubMember", New Object() {sNirvanaID, sNirvanaPW})(0))
	End Function

	''' <summary>
	''' sError travels both ways, and the service's reply to it comes back in r(1).
	''' </summary>
	<SoapDocumentMethod(NS & "EliteTraderNewStrategy", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
	Public Function EliteTraderNewStrategy(sNirvanaID As String, sNirvanaPW As String, sStrategyName As String, ByRef sError As String) As Boolean
		Dim r = Invoke("EliteTraderNewStrategy", New Object() {sNirvanaID, sNirvanaPW, sStrategyName, sError})
		sError = CStr(r(1))
		Return CBool(r(0))
	End Function

	''' <summary>
	''' r(1) is the count, r(2) the ids, r(3) the names and r(4) the error text. The two arrays are
	''' paired by index, so the id at position k belongs to the name at position k.
	''' </summary>
	<SoapDocumentMethod(NS & "EliteTraderGetStrategyNames", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
	Public Function EliteTraderGetStrategyNames(sNirvanaID As String, sNirvanaPW As String, ByRef nStrategyCount As Integer, ByRef lStrategyIDs() As Integer, ByRef lStrategyNames() As String, ByRef sError As String) As Boolean
		Dim r = Invoke("EliteTraderGetStrategyNames", New Object() {sNirvanaID, sNirvanaPW, nStrategyCount, lStrategyIDs, lStrategyNames, sError})
		nStrategyCount = CInt(r(1)) : lStrategyIDs = CType(r(2), Integer()) : lStrategyNames = CType(r(3), String()) : sError = CStr(r(4))
		Return CBool(r(0))
	End Function

	''' <summary>
	''' Invoke maps the object array onto the wrapped request by position. The array must list the
	''' parameters in exactly the order they are declared, or values land in the wrong elements.
	''' sError, the last and only ByRef parameter, comes back in r(1).
	''' </summary>
	<SoapDocumentMethod(NS & "EliteTraderSaveOrder3", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
	Public Function EliteTraderSaveOrder3(sNirvanaID As String, sNirvanaPW As String, nStrategyID As Integer, sBroker As String, sAccountName As String, sOrderNumber As String, sSymbol As String, nSymbolType As Short, sCountry As String, sExchange As String, bInPosition As Boolean, nEquity As Double, dOrderDate As Date, nOrderType As Short, nOrderAction As Short, nTimeInForce As Short, nFundingStyle As Short, nOrderEvent As Short, nQuantity As Single, nLimitPrice As Double, nStopPrice As Double, nTrailOffset As Double, nCommission As Double, dExecutionDate As Date, nExecutionPrice As Double, sMessage As String, ByRef sError As String) As Boolean
		Dim r = Invoke("EliteTraderSaveOrder3", New Object() {sNirvanaID, sNirvanaPW, nStrategyID, sBroker, sAccountName, sOrderNumber, sSymbol, nSymbolType, sCountry, sExchange, bInPosition, nEquity, dOrderDate, nOrderType, nOrderAction, nTimeInForce, nFundingStyle, nOrderEvent, nQuantity, nLimitPrice, nStopPrice, nTrailOffset, nCommission, dExecutionDate, nExecutionPrice, sMessage, sError})
		sError = CStr(r(1))
		Return CBool(r(0))
	End Function

	''' <summary>
	''' nTradeCount and sError are both ByRef and come back in that order, in r(1) and r(2), after
	''' the Boolean result.
	''' </summary>
	<SoapDocumentMethod(NS & "EliteTraderStrategyTradeCountOfFundingStyle", RequestNamespace:=NS, ResponseNamespace:=NS, Use:=Description.SoapBindingUse.Literal, ParameterStyle:=SoapParameterStyle.Wrapped)>
	Public Function EliteTraderStrategyTradeCountOfFundingStyle(sNirvanaID As String, sNirvanaPW As String, nStrategyID As Integer, nFundingStyle As Short, ByRef nTradeCount As Integer, ByRef sError As String) As Boolean
		Dim r = Invoke("EliteTraderStrategyTradeCountOfFundingStyle", New Object() {sNirvanaID, sNirvanaPW, nStrategyID, nFundingStyle, nTradeCount, sError})
		nTradeCount = CInt(r(1)) : sError = CStr(r(2))
		Return CBool(r(0))
	End Function

End Class
