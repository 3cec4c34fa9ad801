Imports System.Runtime.Serialization
Imports System.Xml.Serialization

' The web service's data types, shared by this SOAP client (OTWebService) and 039's message contracts (ETWebService):
' an order and a position as EliteTraderSaveOrder3 and EliteTraderSavePosition send them, and a strategy's id and name.
<XmlType([Namespace]:="http://fenvelio.com/"), DataContract([Namespace]:="http://fenvelio.com/")>
Public Class ETOrder
	''' <summary>
	''' Every public field is a DataMember, so each field's name and type form the wire contract for
	''' both the XML and data-contract serializers. Renaming, retyping or dropping a field changes
	''' what the service receives.
	''' </summary>
	<DataMember> Public sOrderNumber As String
	<DataMember> Public sSymbol As String
	<DataMember> Public nSymbolType As Short
	<DataMember> Public sCountry As String
	<DataMember> Public sExchange As String
	<DataMember> Public bInPosition As Boolean
	<DataMember> Public nEquity As Double
	<DataMember> Public dOrderDate As Date
	<DataMember> Public nOrderType As Short
	<DataMember> Public nOrderAction As Short
	<DataMember> Public nTimeInForce As Short
	<DataMember> Public nFundingStyle As Short
	<DataMember> Public nOrderEvent As Short
	''' <summary>
	''' nQuantity is a Single while prices and equity are Doubles. EliteTraderSaveOrder3 takes the
	''' same widths, so change both together or values will be narrowed on the way out.
	''' </summary>
	<DataMember> Public nQuantity As Single
	<DataMember> Public nLimitPrice As Double
	<DataMember> Public nStopPrice As Double
	<DataMember> Public nTrailOffset As Double
	<DataMember> Public nCommission As Double
	<DataMember> Public dExecutionDate As Date
	<DataMember> Public nExecutionPrice As Double
	<DataMember> Public sMessage As String
End Class

''' <summary>
''' The XmlType and DataContract namespace matches ETOrder and the SOAP client's NS constant, so all
''' three types bind to one XML namespace.
''' </summary>
<XmlType([Namespace]:="http://fenvelio.com/"), DataContract([Namespace]:="http://fenvelio.com/")>
Public Class ETPosition
	<DataMember> Public sSymbol As String
	<DataMember> Public nSymbolType As Short
	<DataMember> Public sCountry As String
	<DataMember> Public sExchange As String
	<DataMember> Public nFundingStyle As Short
	<DataMember> Public dEntryDate As Date
	<DataMember> Public dExitDate As Date
	<DataMember> Public nEntryPrice As Double
	<DataMember> Public nExitPrice As Double
	<DataMember> Public nEntryEquity As Double
	''' <summary>
	''' The closeable and pending quantities are Single, like ETOrder.nQuantity, while prices and
	''' profit or loss stay Double.
	''' </summary>
	<DataMember> Public nCloseableQuantity As Single
	<DataMember> Public nPendingBuyQuantity As Single
	<DataMember> Public nPendingSellQuantity As Single
	<DataMember> Public nLastExecutionPrice As Double
	<DataMember> Public nCurrentPL As Double
	<DataMember> Public nRealizedPL As Double
End Class

''' <summary>
''' A strategy's id and name as one record. EliteTraderGetStrategyNames returns ids and names as two
''' parallel arrays instead of this type.
''' </summary>
<XmlType([Namespace]:="http://fenvelio.com/"), DataContract([Namespace]:="http://fenvelio.com/")>
Public Class CStrategyName
	<DataMember> Public nStrategyID As Integer
	<DataMember> Public sStrategyName As String
End Class
