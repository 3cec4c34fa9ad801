' Defines the request body and the response message for the EliteTraderSaveOrder3 SOAP operation
' of the ETWebService client. EliteTraderSaveOrder3RequestBody carries one order record as 27
' public fields, numbered Order 0 to 26. On the reply side, EliteTraderSaveOrder3Response puts
' EliteTraderSaveOrder3ResponseBody straight into the SOAP body, and that body returns a Boolean
' result and an error string. None of the types has logic or shared state. Callers either set the
' fields or use the all-arguments constructor, and the serializer reads and writes the fields in
' their Order sequence.
Namespace ETWebService

    ''' <summary>
    ''' The DataContract namespace and each member's Order value together fix the XML that is sent.
    ''' Changing either one changes element names or element positions on the wire, so keep them in
    ''' step with the service.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")> _
    Public Class EliteTraderSaveOrder3RequestBody

        ''' <summary>
        ''' A string member marked EmitDefaultValue:=False is left out of the XML entirely when it
        ''' is Nothing. Only Nothing triggers this; any other string value, empty or not, is
        ''' written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public sDalrizaID As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sDalrizaPW As String

        ''' <summary>
        ''' nStrategyID does not set EmitDefaultValue:=False. As a value type it is therefore always
        ''' written, and an unset ID goes out as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
        Public nStrategyID As Integer

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=3)> _
        Public sBroker As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)> _
        Public sAccountName As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=5)> _
        Public sOrderNumber As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=6)> _
        Public sSymbol As String

        ''' <summary>
        ''' No meaning or range check is attached to nSymbolType here. Any Short from -32768 to
        ''' 32767 is sent unchanged.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)> _
        Public nSymbolType As Short

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=8)> _
        Public sCountry As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=9)> _
        Public sExchange As String

        ''' <summary>
        ''' bInPosition is always emitted, so an unset flag is sent as an explicit False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)> _
        Public bInPosition As Boolean

        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)> _
        Public nEquity As Double

        ''' <summary>
        ''' Date is a value type, so an unset dOrderDate holds Date.MinValue. Because
        ''' EmitDefaultValue:=False is not set, that value is still serialized rather than omitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)> _
        Public dOrderDate As Date

        ''' <summary>
        ''' nOrderType, nOrderAction, nTimeInForce, nFundingStyle and nOrderEvent fill Order slots
        ''' 13 to 17 as plain Short codes. Nothing in this class maps them to names.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)> _
        Public nOrderType As Short

        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)> _
        Public nOrderAction As Short

        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)> _
        Public nTimeInForce As Short

        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)> _
        Public nFundingStyle As Short

        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)> _
        Public nOrderEvent As Short

        ''' <summary>
        ''' nQuantity is Single, while the price fields are Double. Single holds about seven
        ''' significant digits, so a value like 16777217 is stored as 16777216 before it is ever
        ''' sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)> _
        Public nQuantity As Single

        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)> _
        Public nLimitPrice As Double

        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)> _
        Public nStopPrice As Double

        <System.Runtime.Serialization.DataMemberAttribute(Order:=21)> _
        Public nTrailOffset As Double

        <System.Runtime.Serialization.DataMemberAttribute(Order:=22)> _
        Public nCommission As Double

        ''' <summary>
        ''' dExecutionDate follows the same rule as dOrderDate: it is always written, and
        ''' Date.MinValue goes out when it is unset.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=23)> _
        Public dExecutionDate As Date

        <System.Runtime.Serialization.DataMemberAttribute(Order:=24)> _
        Public nExecutionPrice As Double

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=25)> _
        Public sMessage As String

        ''' <summary>
        ''' sError is sent as the last element and is dropped from the XML when it is Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=26)> _
        Public sError As String

        ''' <summary>
        ''' After this constructor runs, strings are Nothing and are omitted when sent. Numbers are
        ''' 0, Booleans are False and Dates are Date.MinValue, and all of those are still written.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The parameters follow Order 0 to 26, and each one is stored in the field of the same
        ''' name. Me. is required because every parameter shadows its field. No value is checked, so
        ''' Nothing and out-of-range numbers pass straight into the message.
        ''' </summary>
        Public Sub New(ByVal sDalrizaID As String, ByVal sDalrizaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal sOrderNumber As String, ByVal sSymbol As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal sExchange As String, ByVal bInPosition As Boolean, ByVal nEquity As Double, ByVal dOrderDate As Date, ByVal nOrderType As Short, ByVal nOrderAction As Short, ByVal nTimeInForce As Short, ByVal nFundingStyle As Short, ByVal nOrderEvent As Short, ByVal nQuantity As Single, ByVal nLimitPrice As Double, ByVal nStopPrice As Double, ByVal nTrailOffset As Double, ByVal nCommission As Double, ByVal dExecutionDate As Date, ByVal nExecutionPrice As Double, ByVal sMessage As String, ByVal sError As String)
            MyBase.New()
            Me.sDalrizaID = sDalrizaID
            Me.sDalrizaPW = sDalrizaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.sOrderNumber = sOrderNumber
            Me.sSymbol = sSymbol
            Me.nSymbolType = nSymbolType
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.bInPosition = bInPosition
            Me.nEquity = nEquity
            Me.dOrderDate = dOrderDate
            Me.nOrderType = nOrderType
            Me.nOrderAction = nOrderAction
            Me.nTimeInForce = nTimeInForce
            Me.nFundingStyle = nFundingStyle
            Me.nOrderEvent = nOrderEvent
            Me.nQuantity = nQuantity
            Me.nLimitPrice = nLimitPrice
            Me.nStopPrice = nStopPrice
            Me.nTrailOffset = nTrailOffset
            Me.nCommission = nCommission
            Me.dExecutionDate = dExecutionDate
            Me.nExecutionPrice = nExecutionPrice
            Me.sMessage = sMessage
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' IsWrapped:=False adds no wrapper element around the message. The element
    ''' EliteTraderSaveOrder3Response, taken from the Body member, is itself the child of the SOAP
    ''' body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class EliteTraderSaveOrder3Response

        ''' <summary>
        ''' Name overrides the field name, so the XML element is EliteTraderSaveOrder3Response, not
        ''' Body. Renaming this VB field leaves the wire format alone; changing Name or Namespace
        ''' does not.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSaveOrder3Response", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As EliteTraderSaveOrder3ResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The caller's body object is stored by reference, not copied.
        ''' </summary>
        Public Sub New(ByVal Body As EliteTraderSaveOrder3ResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' The reply body has two members: the operation's Boolean result at Order 0 and an error
    ''' string at Order 1.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")> _
    Public Class EliteTraderSaveOrder3ResponseBody

        ''' <summary>
        ''' IsRequired is not set on this member. A reply that lacks this element therefore leaves
        ''' the field False, which cannot be told apart from an explicit False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)> _
        Public EliteTraderSaveOrder3Result As Boolean

        ''' <summary>
        ''' A reply that omits sError leaves this field Nothing, so test for Nothing before using
        ''' it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Both arguments are copied straight into their matching fields.
        ''' </summary>
        Public Sub New(ByVal EliteTraderSaveOrder3Result As Boolean, ByVal sError As String)
            MyBase.New()
            Me.EliteTraderSaveOrder3Result = EliteTraderSaveOrder3Result
            Me.sError = sError
        End Sub

    End Class

End Namespace
