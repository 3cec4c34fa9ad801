' Defines the message types for two SOAP operations, SaveOrder and UploadStatus. Both operations
' use the same two-level shape. An unwrapped message contract holds a single Body field whose
' element name is the operation or reply name. That Body is a data contract whose public fields
' are serialized in Order sequence. SaveOrderRequestBody repeats the 27-field order layout, while
' UploadStatusRequestBody sends only the sDalriza pair, a strategy ID, an eUploadStatus value and
' an error string. Each reply body returns a Boolean result followed by an sError string.
Namespace ETWebService

    ''' <summary>
    ''' To send a SaveOrder request, a caller fills a SaveOrderRequestBody and passes it in here.
    ''' Because IsWrapped:=False, the element SaveOrder is placed directly in the SOAP body with no
    ''' extra wrapper.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
    Public Class SaveOrderRequest

        ''' <summary>
        ''' The XML element is named SaveOrder, not Body. Its Namespace must equal the DataContract
        ''' namespace of SaveOrderRequestBody for the body fields to line up.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SaveOrder", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As SaveOrderRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Keeps a reference to the caller's body object; no copy is made.
        ''' </summary>
        Public Sub New(ByVal Body As SaveOrderRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' The fields and their Order values match EliteTraderSaveOrder3RequestBody one for one, but
    ''' the two are separate types. An instance of one cannot be passed where the other is expected,
    ''' and an edit to one layout does not carry over to the other.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class SaveOrderRequestBody

        ''' <summary>
        ''' The sDalrizaID and sDalrizaPW strings at Order 0 and 1 are omitted from the XML when
        ''' Nothing, not sent as empty elements.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public sDalrizaID As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sDalrizaPW As String

        ''' <summary>
        ''' nStrategyID is an Integer, so values are limited to about ±2.1 billion. It is always
        ''' emitted, even when it is 0.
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

        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)> _
        Public nSymbolType As Short

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=8)> _
        Public sCountry As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=9)> _
        Public sExchange As String

        ''' <summary>
        ''' bInPosition has no omit rule, so False is sent explicitly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)> _
        Public bInPosition As Boolean

        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)> _
        Public nEquity As Double

        ''' <summary>
        ''' dOrderDate defaults to Date.MinValue when unset, and that value is serialized like any
        ''' other date.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)> _
        Public dOrderDate As Date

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
        ''' Because nQuantity is a Single, precision drops past about seven digits; for example,
        ''' 1234567.8 cannot be held exactly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)> _
        Public nQuantity As Single

        ''' <summary>
        ''' nLimitPrice, nStopPrice and nTrailOffset are Doubles that are always written. An unset
        ''' price goes out as 0, so the XML alone cannot separate "not set" from "zero".
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)> _
        Public nLimitPrice As Double

        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)> _
        Public nStopPrice As Double

        <System.Runtime.Serialization.DataMemberAttribute(Order:=21)> _
        Public nTrailOffset As Double

        <System.Runtime.Serialization.DataMemberAttribute(Order:=22)> _
        Public nCommission As Double

        <System.Runtime.Serialization.DataMemberAttribute(Order:=23)> _
        Public dExecutionDate As Date

        ''' <summary>
        ''' nExecutionPrice, like the other Double fields, is sent even when it is 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=24)> _
        Public nExecutionPrice As Double

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=25)> _
        Public sMessage As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=26)> _
        Public sError As String

        ''' <summary>
        ''' Leaves every field at its type default: Nothing for strings, 0 for numbers, False for
        ''' Booleans and Date.MinValue for Dates.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Takes the 27 values in wire order and stores each in its like-named field. Me. is what
        ''' separates each field from the parameter that shadows it. No argument is validated.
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
    ''' The reply element SaveOrderResponse sits directly in the SOAP body, because
    ''' IsWrapped:=False.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class SaveOrderResponse

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SaveOrderResponse", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As SaveOrderResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As SaveOrderResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' The reply data: the Boolean outcome at Order 0 and the error text at Order 1.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class SaveOrderResponseBody

        ''' <summary>
        ''' This member is not marked IsRequired, so if the reply leaves it out it stays False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)> _
        Public SaveOrderResult As Boolean

        ''' <summary>
        ''' sError is omitted when Nothing, so a reply without it leaves this field Nothing; check
        ''' before use.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores both values in their fields without checking them.
        ''' </summary>
        Public Sub New(ByVal SaveOrderResult As Boolean, ByVal sError As String)
            MyBase.New()
            Me.SaveOrderResult = SaveOrderResult
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' Carries an UploadStatusRequestBody as the SOAP body element UploadStatus, with no outer
    ''' wrapper element.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class UploadStatusRequest

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadStatus", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As UploadStatusRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As UploadStatusRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' A short request with five members: the sDalrizaID and sDalrizaPW pair, nStrategyID, nStatus
    ''' and sError, sent in that order.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")> _
    Public Class UploadStatusRequestBody

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public sDalrizaID As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sDalrizaPW As String

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
        Public nStrategyID As Integer

        ''' <summary>
        ''' nStatus has no EmitDefaultValue:=False, so it is always written. An unset field carries
        ''' the enum's zero value.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)> _
        Public nStatus As eUploadStatus

        ''' <summary>
        ''' This request's sError field is left out of the XML whenever it is Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The arguments are in Order sequence and are copied into their fields without checks.
        ''' </summary>
        Public Sub New(ByVal sDalrizaID As String, ByVal sDalrizaPW As String, ByVal nStrategyID As Integer, ByVal nStatus As eUploadStatus, ByVal sError As String)
            MyBase.New()
            Me.sDalrizaID = sDalrizaID
            Me.sDalrizaPW = sDalrizaPW
            Me.nStrategyID = nStrategyID
            Me.nStatus = nStatus
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' The reply element UploadStatusResponse is placed directly in the SOAP body.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class UploadStatusResponse

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadStatusResponse", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As UploadStatusResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As UploadStatusResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")> _
    Public Class UploadStatusResponseBody

        ''' <summary>
        ''' When the reply omits this element, the field keeps its default of False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)> _
        Public UploadStatusResult As Boolean

        ''' <summary>
        ''' A reply that lacks this element leaves sError as Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores both arguments unchanged.
        ''' </summary>
        Public Sub New(ByVal UploadStatusResult As Boolean, ByVal sError As String)
            MyBase.New()
            Me.UploadStatusResult = UploadStatusResult
            Me.sError = sError
        End Sub

    End Class

End Namespace
