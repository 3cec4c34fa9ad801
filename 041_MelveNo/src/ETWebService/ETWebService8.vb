' Defines the message types for three position-checking SOAP operations:
' EliteTraderVerifyOpenPositions, VerifyOpenPositions and LostOpenPositions. Every request body
' sends the sDalrizaID and sDalrizaPW pair, a strategy ID, broker and account names, and two
' ETPosition arrays. The two Verify requests carry lOTPositions and lAbandonedPositions, while
' LostOpenPositions carries lOTPositions and lLostPositions. Both Verify reply bodies return a
' Boolean result, an lAbandonedPositions array and an error string. Each message contract is
' unwrapped, so its single Body field becomes the operation's element in the SOAP body. The
' constructors store the caller's arrays by reference, without copying or checking them.
Namespace ETWebService

    ''' <summary>
    ''' The EliteTraderVerifyOpenPositionsRequestBody is sent as the element
    ''' EliteTraderVerifyOpenPositions directly inside the SOAP body.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class EliteTraderVerifyOpenPositionsRequest

        ''' <summary>
        ''' Name sets the element to EliteTraderVerifyOpenPositions instead of Body. Namespace must
        ''' match the body type's DataContract namespace for its members to be read back.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderVerifyOpenPositions", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As EliteTraderVerifyOpenPositionsRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The body is stored by reference, so changes made to it before sending still reach the
        ''' message.
        ''' </summary>
        Public Sub New(ByVal Body As EliteTraderVerifyOpenPositionsRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' Holds the identity fields and two position lists, serialized in Order 0 to 7.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class EliteTraderVerifyOpenPositionsRequestBody

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public sDalrizaID As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sDalrizaPW As String

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
        Public nStrategyID As Integer

        ''' <summary>
        ''' sBroker and sAccountName are strings that disappear from the XML when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=3)> _
        Public sBroker As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)> _
        Public sAccountName As String

        ''' <summary>
        ''' A Nothing array is omitted completely. A zero-length array is still written, as an empty
        ''' element, so "no list" and "empty list" look different on the wire.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=5)> _
        Public lOTPositions() As ETPosition

        ''' <summary>
        ''' lAbandonedPositions is sent here, and a field of the same name comes back in the reply
        ''' body. The two are separate arrays on separate objects.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=6)> _
        Public lAbandonedPositions() As ETPosition

        ''' <summary>
        ''' sError comes last at Order 7 and is dropped when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=7)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Each argument lands in its like-named field. The arrays are assigned as references, so
        ''' changes to the caller's array elements before serialization show up in what is sent.
        ''' </summary>
        Public Sub New(ByVal sDalrizaID As String, ByVal sDalrizaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOTPositions() As ETPosition, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New()
            Me.sDalrizaID = sDalrizaID
            Me.sDalrizaPW = sDalrizaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOTPositions = lOTPositions
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' The reply element EliteTraderVerifyOpenPositionsResponse is carried directly in the SOAP
    ''' body.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False)> _
    Public Class EliteTraderVerifyOpenPositionsResponse

        ''' <summary>
        ''' The element name comes from Name, not from the field name Body. Namespace must match the
        ''' reply body's DataContract namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderVerifyOpenPositionsResponse", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As EliteTraderVerifyOpenPositionsResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As EliteTraderVerifyOpenPositionsResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' The reply data: a Boolean result, an ETPosition array and an error string, in Order 0 to 2.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
    Public Class EliteTraderVerifyOpenPositionsResponseBody

        ''' <summary>
        ''' This member is not marked IsRequired, so a reply that leaves it out yields False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)> _
        Public EliteTraderVerifyOpenPositionsResult As Boolean

        ''' <summary>
        ''' If the reply omits this array, the field stays Nothing. A For Each over Nothing raises
        ''' NullReferenceException, so check for Nothing before looping.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public lAbandonedPositions() As ETPosition

        ''' <summary>
        ''' sError is Nothing whenever the reply does not carry it.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the result, the array reference and the error text as given.
        ''' </summary>
        Public Sub New(ByVal EliteTraderVerifyOpenPositionsResult As Boolean, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New()
            Me.EliteTraderVerifyOpenPositionsResult = EliteTraderVerifyOpenPositionsResult
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' Same shape as EliteTraderVerifyOpenPositionsRequest, but the body element is named
    ''' VerifyOpenPositions.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class VerifyOpenPositionsRequest

        ''' <summary>
        ''' Name and Namespace here decide the element that holds the body in the SOAP message.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="VerifyOpenPositions", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As VerifyOpenPositionsRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As VerifyOpenPositionsRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' Member names, types and Order values match EliteTraderVerifyOpenPositionsRequestBody, yet
    ''' the two types cannot be used in place of each other.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/"), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class VerifyOpenPositionsRequestBody

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public sDalrizaID As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sDalrizaPW As String

        ''' <summary>
        ''' nStrategyID is always emitted; an unset ID is sent as 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
        Public nStrategyID As Integer

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=3)> _
        Public sBroker As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)> _
        Public sAccountName As String

        ''' <summary>
        ''' When lOTPositions is Nothing it is left out, but a zero-length array is still written as
        ''' an empty element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=5)> _
        Public lOTPositions() As ETPosition

        ''' <summary>
        ''' The outgoing lAbandonedPositions list, sent at Order 6.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=6)> _
        Public lAbandonedPositions() As ETPosition

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=7)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Copies all eight arguments into their fields, sharing the two array references rather
        ''' than copying them.
        ''' </summary>
        Public Sub New(ByVal sDalrizaID As String, ByVal sDalrizaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOTPositions() As ETPosition, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New()
            Me.sDalrizaID = sDalrizaID
            Me.sDalrizaPW = sDalrizaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOTPositions = lOTPositions
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' The reply element VerifyOpenPositionsResponse sits directly in the SOAP body.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class VerifyOpenPositionsResponse

        <System.ServiceModel.MessageBodyMemberAttribute(Name:="VerifyOpenPositionsResponse", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As VerifyOpenPositionsResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As VerifyOpenPositionsResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' Same three-member reply layout as the EliteTrader variant.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class VerifyOpenPositionsResponseBody

        ''' <summary>
        ''' Because IsRequired is not set, a missing element leaves this result False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)> _
        Public VerifyOpenPositionsResult As Boolean

        ''' <summary>
        ''' This array is Nothing when the reply omits it; guard against that before iterating.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public lAbandonedPositions() As ETPosition

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=2)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Stores the values unchanged, keeping the array by reference.
        ''' </summary>
        Public Sub New(ByVal VerifyOpenPositionsResult As Boolean, ByVal lAbandonedPositions() As ETPosition, ByVal sError As String)
            MyBase.New()
            Me.VerifyOpenPositionsResult = VerifyOpenPositionsResult
            Me.lAbandonedPositions = lAbandonedPositions
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' The LostOpenPositionsRequestBody is sent as the element LostOpenPositions with no outer
    ''' wrapper.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class LostOpenPositionsRequest

        ''' <summary>
        ''' The element name LostOpenPositions is set by Name, and Namespace must match the body
        ''' type's namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LostOpenPositions", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As LostOpenPositionsRequestBody

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal Body As LostOpenPositionsRequestBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

    ''' <summary>
    ''' Uses the same layout as the Verify request bodies except at Order 6.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/"), _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class LostOpenPositionsRequestBody

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=0)> _
        Public sDalrizaID As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=1)> _
        Public sDalrizaPW As String

        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)> _
        Public nStrategyID As Integer

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=3)> _
        Public sBroker As String

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=4)> _
        Public sAccountName As String

        ''' <summary>
        ''' lOTPositions is omitted when Nothing and written as an empty element when its length is
        ''' 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=5)> _
        Public lOTPositions() As ETPosition

        ''' <summary>
        ''' lLostPositions sits at Order 6, the slot that lAbandonedPositions holds in the Verify
        ''' bodies. Because the element names differ, one body's XML cannot be read as the other.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=6)> _
        Public lLostPositions() As ETPosition

        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=False, Order:=7)> _
        Public sError As String

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' The arguments arrive in Order sequence. Each one, including both array references, is
        ''' assigned to its matching field.
        ''' </summary>
        Public Sub New(ByVal sDalrizaID As String, ByVal sDalrizaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOTPositions() As ETPosition, ByVal lLostPositions() As ETPosition, ByVal sError As String)
            MyBase.New()
            Me.sDalrizaID = sDalrizaID
            Me.sDalrizaPW = sDalrizaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOTPositions = lOTPositions
            Me.lLostPositions = lLostPositions
            Me.sError = sError
        End Sub

    End Class

    ''' <summary>
    ''' The reply element LostOpenPositionsResponse is placed directly in the SOAP body.
    ''' </summary>
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced), _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=False), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class LostOpenPositionsResponse

        ''' <summary>
        ''' Name sets the reply element to LostOpenPositionsResponse in place of the field name
        ''' Body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="LostOpenPositionsResponse", [Namespace]:="http://fenvelio.com/", Order:=0)> _
        Public Body As LostOpenPositionsResponseBody

        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Holds the caller's body object by reference.
        ''' </summary>
        Public Sub New(ByVal Body As LostOpenPositionsResponseBody)
            MyBase.New()
            Me.Body = Body
        End Sub

    End Class

End Namespace
