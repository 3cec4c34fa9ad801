Namespace ETWebService
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class LostOpenPositionsResponseBody
        
        ''' <summary>
        ''' Boolean outcome flag. It has no EmitDefaultValue:=false, so it is always written, and a
        ''' False result appears in the reply as an explicit element rather than being left out.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public LostOpenPositionsResult As Boolean
        
        ''' <summary>
        ''' With EmitDefaultValue:=false, a Nothing array is left out of the XML. On the receiving
        ''' side a missing element leaves this field Nothing, so callers must test for Nothing
        ''' before iterating. An allocated array is not the default value, so even a zero-length one
        ''' is written as an element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public lLostPositions() As ETPosition
        
        ''' <summary>
        ''' Omitted from the XML when it is Nothing. A reply that carries no error text therefore
        ''' deserializes with this field still Nothing, so check it with Is Nothing rather than
        ''' comparing it with a string.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Leaves the members at their type defaults: False, Nothing and Nothing. These are also
        ''' the values the members keep when their elements are absent from a received reply.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns each argument straight to its field. The array is a reference type, so the body
        ''' shares the caller's array, and later element changes made through either reference are
        ''' seen by both.
        ''' </summary>
        Public Sub New(ByVal LostOpenPositionsResult As Boolean, ByVal lLostPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.LostOpenPositionsResult = LostOpenPositionsResult
            Me.lLostPositions = lLostPositions
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for the EliteTraderStrategyTradeCountOfFundingStyle operation.
    ''' IsWrapped:=false adds no wrapper element around the body parts, so the single Body member
    ''' becomes the top element of the SOAP body under the name given in its MessageBodyMember
    ''' attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleRequest
        
        ''' <summary>
        ''' The Name equals the operation name, and the Namespace equals the DataContract namespace
        ''' of the body class. The body's fields are therefore written as children of this element
        ''' in that same namespace. Changing either value produces an element that no longer matches
        ''' the operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountOfFundingStyle", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTradeCountOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Body remains Nothing until the caller assigns it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the body object it is given rather than a copy, so field changes made after
        ''' construction are still sent if they happen before the message is serialized.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTradeCountOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Request fields for the of-funding-style trade count. Their Order values fix the element
    ''' sequence as sNirvanaID, sNirvanaPW, nStrategyID, nFundingStyle, nTradeCount, sError. For
    ''' example, take sNirvanaPW and sError as Nothing, nStrategyID 7, nFundingStyle 2 and
    ''' nTradeCount 0. The XML then holds sNirvanaID, nStrategyID 7, nFundingStyle 2 and nTradeCount
    ''' 0, and both Nothing strings are dropped.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Omitted from the request when Nothing, because of EmitDefaultValue:=false. Changing its
        ''' Order value moves it in the element sequence the service reads.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Integer member with default emission, so it is always sent, including when it is 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Short field, range -32768 to 32767. Under Visual Basic's default overflow checking,
        ''' converting an Integer outside that range into it throws an OverflowException before any
        ''' message is built.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' nTradeCount appears in both the request body and the response body, so the value travels
        ''' in both directions. The value sent here is always emitted, even 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' sError likewise appears on both sides of the exchange. When left Nothing, it is left out
        ''' of the request.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        ''' <summary>
        ''' All numeric members start at 0 and the strings at Nothing. Because the numbers are
        ''' always emitted, a body sent without setting them carries explicit zeros.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Arguments follow the same order as the Order values, so positional calls line up with
        ''' the wire sequence. Each field is assigned unchanged, with no validation.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nFundingStyle As Short, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nFundingStyle = nFundingStyle
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for EliteTraderStrategyTradeCountOfFundingStyle. The body element is named
    ''' after the operation with Response appended, and the unwrapped contract makes that element
    ''' the whole SOAP body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleResponse
        
        ''' <summary>
        ''' When a reply is deserialized, the content of this element fills Body. Read the result
        ''' flag, count and error text from here once the call returns.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountOfFundingStyleResponse", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTradeCountOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Body is Nothing until it is assigned or filled from a received message.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the supplied body reference as is.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTradeCountOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response fields in the order Result, nTradeCount, sError. The flag and count are always
    ''' present in a serialized reply. sError is present only when it is not Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class EliteTraderStrategyTradeCountOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Always emitted, so False is sent explicitly. It is Order 0, ahead of the count.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderStrategyTradeCountOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' Always emitted, so a count of 0 is indistinguishable on the wire from an unset count.
        ''' Read it together with the result flag.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Omitted when Nothing. After deserialization a missing element leaves the field Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Defaults are False, 0 and Nothing, the same values a reply without elements would
        ''' produce.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Plain field assignment in parameter order, with no checks.
        ''' </summary>
        Public Sub New(ByVal EliteTraderStrategyTradeCountOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.EliteTraderStrategyTradeCountOfFundingStyleResult = EliteTraderStrategyTradeCountOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for StrategyTradeCountOfFundingStyle. Its body class has the same field
    ''' layout as the EliteTrader-prefixed request, and only the element name here differs, so the
    ''' two messages are told apart solely by that name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTradeCountOfFundingStyleRequest
        
        ''' <summary>
        ''' The element name must match the StrategyTradeCountOfFundingStyle operation. The
        ''' namespace matches the body class so its child elements share it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountOfFundingStyle", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTradeCountOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Body stays Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the given body reference rather than a copy.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.StrategyTradeCountOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same six members and Order sequence as the EliteTrader-prefixed request body. Values are
    ''' always written for the three numeric fields and only when not Nothing for the three strings.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class StrategyTradeCountOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Left out of the XML when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always sent, even when 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Short, so only -32768 to 32767 can be stored. Unlike the strings, it is always emitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' Sent in the request and returned again in the response body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Omitted when Nothing. The response carries its own sError member.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        ''' <summary>
        ''' Numeric members start at 0 and are sent as zeros unless set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter order matches the Order values of the fields. Values are stored as given.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nFundingStyle As Short, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nFundingStyle = nFundingStyle
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for StrategyTradeCountOfFundingStyle. The unwrapped body element carries the
    ''' operation name with Response appended.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTradeCountOfFundingStyleResponse
        
        ''' <summary>
        ''' After the call returns, this holds the deserialized result flag, count and error text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountOfFundingStyleResponse", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTradeCountOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Body is Nothing until assigned or deserialized.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the supplied body reference.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.StrategyTradeCountOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same three-member layout as the other trade-count responses: the flag at Order 0, the count
    ''' at 1 and the error text at 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class StrategyTradeCountOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Always present in the XML, including when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public StrategyTradeCountOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' Always present. A 0 here cannot be told apart from an unset count without the result
        ''' flag.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Present only when not Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Starts at False, 0 and Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the three arguments in Order sequence.
        ''' </summary>
        Public Sub New(ByVal StrategyTradeCountOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.StrategyTradeCountOfFundingStyleResult = StrategyTradeCountOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for EliteTraderStrategyTradeCountNotOfFundingStyle. Its body fields match
    ''' the of-funding-style request exactly, so the element name given below is what separates the
    ''' two operations on the wire.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleRequest
        
        ''' <summary>
        ''' The element name must match the NotOfFundingStyle operation. The shared namespace places
        ''' the body's fields beneath it.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountNotOfFundingStyle", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTradeCountNotOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Body starts as Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Holds the given body by reference.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTradeCountNotOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Fields in the order sNirvanaID, sNirvanaPW, nStrategyID, nFundingStyle, nTradeCount, sError.
    ''' nFundingStyle is sent the same way as in the of-funding-style request. Only the operation
    ''' the message targets differs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Dropped from the XML when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always emitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Short value, range -32768 to 32767, always emitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' Carried in the request and echoed as a member of the response body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Omitted from the request while Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        ''' <summary>
        ''' Fields start at 0 or Nothing, and the numeric zeros are still sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores each argument unchanged, in the same order as the wire sequence.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nFundingStyle As Short, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nFundingStyle = nFundingStyle
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for EliteTraderStrategyTradeCountNotOfFundingStyle, with the unwrapped body
    ''' element named after the operation plus Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleResponse
        
        ''' <summary>
        ''' Filled from the reply. Its body holds the flag, the count and optional error text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTradeCountNotOfFundingStyleResponse", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTradeCountNotOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Body is Nothing until assigned or deserialized.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the supplied body reference.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTradeCountNotOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' The flag comes first, then the count, then the optional error text. Changing the Order
    ''' values would change how replies are read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class EliteTraderStrategyTradeCountNotOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Always emitted, even when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderStrategyTradeCountNotOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' Always emitted, so 0 is sent explicitly.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Omitted while Nothing, and left Nothing when absent from a reply.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Starts at False, 0 and Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the arguments in Order sequence.
        ''' </summary>
        Public Sub New(ByVal EliteTraderStrategyTradeCountNotOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.EliteTraderStrategyTradeCountNotOfFundingStyleResult = EliteTraderStrategyTradeCountNotOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for StrategyTradeCountNotOfFundingStyle. It has the same body shape as the
    ''' EliteTrader-prefixed NotOfFundingStyle request under a different element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTradeCountNotOfFundingStyleRequest
        
        ''' <summary>
        ''' The element name identifies the operation. The namespace is shared with the body's
        ''' DataContract.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountNotOfFundingStyle", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTradeCountNotOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Body remains Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Holds the body by reference.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.StrategyTradeCountNotOfFundingStyleRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Six members in the fixed sequence used by every funding-style request body in this
    ''' namespace.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class StrategyTradeCountNotOfFundingStyleRequestBody
        
        ''' <summary>
        ''' Not written when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always written, including 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Short, always written, range -32768 to 32767.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nFundingStyle As Short
        
        ''' <summary>
        ''' Present in both the request and the response bodies.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Dropped from the request when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sError As String
        
        ''' <summary>
        ''' Numeric fields default to 0 and are sent as such.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Positional arguments line up with the Order values. They are stored without checks.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nFundingStyle As Short, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nFundingStyle = nFundingStyle
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for StrategyTradeCountNotOfFundingStyle. Its unwrapped body element is the
    ''' operation name plus Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTradeCountNotOfFundingStyleResponse
        
        ''' <summary>
        ''' Receives the deserialized response body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTradeCountNotOfFundingStyleResponse", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTradeCountNotOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Body starts as Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body reference.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.StrategyTradeCountNotOfFundingStyleResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Flag, count and optional error text, in Order 0, 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class StrategyTradeCountNotOfFundingStyleResponseBody
        
        ''' <summary>
        ''' Always emitted, even when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public StrategyTradeCountNotOfFundingStyleResult As Boolean
        
        ''' <summary>
        ''' Always emitted, even when 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Present only when not Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Defaults are False, 0 and Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Field-by-field assignment in Order sequence.
        ''' </summary>
        Public Sub New(ByVal StrategyTradeCountNotOfFundingStyleResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.StrategyTradeCountNotOfFundingStyleResult = StrategyTradeCountNotOfFundingStyleResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for EliteTraderStrategyTotalTradeCount. Its body has no funding-style
    ''' member, so its Order values run 0 to 4 instead of 0 to 5.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTotalTradeCountRequest
        
        ''' <summary>
        ''' The element name matches the TotalTradeCount operation and shares its namespace with the
        ''' body's DataContract.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTotalTradeCount", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTotalTradeCountRequestBody
        
        ''' <summary>
        ''' Body is Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the body reference given.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTotalTradeCountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Five members in the order sNirvanaID, sNirvanaPW, nStrategyID, nTradeCount, sError. With no
    ''' nFundingStyle, nTradeCount moves up to Order 3 and sError to Order 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class EliteTraderStrategyTotalTradeCountRequestBody
        
        ''' <summary>
        ''' Omitted when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always emitted, even 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Order 3 here rather than 4, because no funding-style member precedes it. Always emitted.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Order 4 and omitted when Nothing. The response returns its own sError.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        ''' <summary>
        ''' Numbers start at 0 and strings at Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Five parameters, with no funding-style argument, assigned in Order sequence.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for EliteTraderStrategyTotalTradeCount. The body element is the operation name
    ''' plus Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderStrategyTotalTradeCountResponse
        
        ''' <summary>
        ''' Holds the deserialized flag, count and error text.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderStrategyTotalTradeCountResponse", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.EliteTraderStrategyTotalTradeCountResponseBody
        
        ''' <summary>
        ''' Body is Nothing until set or deserialized.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the supplied body.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.EliteTraderStrategyTotalTradeCountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same response layout as the funding-style counts: a flag, then the count, then optional
    ''' error text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class EliteTraderStrategyTotalTradeCountResponseBody
        
        ''' <summary>
        ''' Always emitted, even when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderStrategyTotalTradeCountResult As Boolean
        
        ''' <summary>
        ''' Always emitted. 0 is a sent value, not an omission.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Omitted while Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Starts at False, 0 and Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Assigns the arguments unchanged.
        ''' </summary>
        Public Sub New(ByVal EliteTraderStrategyTotalTradeCountResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.EliteTraderStrategyTotalTradeCountResult = EliteTraderStrategyTotalTradeCountResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for StrategyTotalTradeCount. It has the same five-member body as the
    ''' EliteTrader-prefixed total count under a different element name.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTotalTradeCountRequest
        
        ''' <summary>
        ''' The element name must match the StrategyTotalTradeCount operation.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTotalTradeCount", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTotalTradeCountRequestBody
        
        ''' <summary>
        ''' Body starts as Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the body reference.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.StrategyTotalTradeCountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Fields in the order sNirvanaID, sNirvanaPW, nStrategyID, nTradeCount, sError, with Order
    ''' values 0 to 4.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class StrategyTotalTradeCountRequestBody
        
        ''' <summary>
        ''' Not written when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' Always written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Order 3, always written, and returned again in the response body.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=3)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Order 4 and dropped while Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        ''' <summary>
        ''' Numeric members default to 0 and are still sent.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow the Order sequence and are stored unchanged.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply message for StrategyTotalTradeCount, with the unwrapped body element named after the
    ''' operation plus Response.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class StrategyTotalTradeCountResponse
        
        ''' <summary>
        ''' Receives the deserialized response body.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="StrategyTotalTradeCountResponse", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.StrategyTotalTradeCountResponseBody
        
        ''' <summary>
        ''' Body is Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given body reference.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.StrategyTotalTradeCountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Flag, count and optional error text at Order 0, 1 and 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class StrategyTotalTradeCountResponseBody
        
        ''' <summary>
        ''' Always present, even when False.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public StrategyTotalTradeCountResult As Boolean
        
        ''' <summary>
        ''' Always present, even when 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=1)>  _
        Public nTradeCount As Integer
        
        ''' <summary>
        ''' Present only when not Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sError As String
        
        ''' <summary>
        ''' Starts at False, 0 and Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Plain assignment of the three arguments.
        ''' </summary>
        Public Sub New(ByVal StrategyTotalTradeCountResult As Boolean, ByVal nTradeCount As Integer, ByVal sError As String)
            MyBase.New
            Me.StrategyTotalTradeCountResult = StrategyTotalTradeCountResult
            Me.nTradeCount = nTradeCount
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request message for UploadSimulation. Its body carries order and position arrays in addition
    ''' to the identifying fields, inside an unwrapped body element named after the operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class UploadSimulationRequest
        
        ''' <summary>
        ''' The element name matches the UploadSimulation operation. The namespace equals the body's
        ''' DataContract namespace.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="UploadSimulation", Namespace:="http://fenvelio.com/", Order:=0)>  _
        Public Body As ETWebService.UploadSimulationRequestBody
        
        ''' <summary>
        ''' Body is Nothing until assigned.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the body object it is given rather than a copy, so changes made to that object
        ''' after construction still reach the message if they happen before it is serialized.
        ''' </summary>
        Public Sub New(ByVal Body As ETWebService.UploadSimulationRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    <System.Diagnostics.DebuggerStepThroughAttribute()>  _
    <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>  _
    <System.Runtime.Serialization.DataContractAttribute(Namespace:="http://fenvelio.com/")>  _
    Public Class UploadSimulationRequestBody
        
        ''' <summary>
        ''' Eight members in the order sNirvanaID, sNirvanaPW, nStrategyID, sBroker, sAccountName,
        ''' lOrders, lPositions, sError. Only nStrategyID is always emitted. Every other member is
        ''' left out while it is Nothing, so a body holding only nStrategyID 5 serializes to that
        ''' single element.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        ''' <summary>
        ''' Dropped from the XML when Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        ''' <summary>
        ''' The only member here without EmitDefaultValue:=false, so it is sent even when 0.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        ''' <summary>
        ''' Omitted when Nothing. Otherwise it is written at Order 3, after nStrategyID.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBroker As String
        
        ''' <summary>
        ''' Omitted when Nothing, at Order 4.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        ''' <summary>
        ''' The array is omitted when Nothing. An allocated array, even a zero-length one, is not
        ''' the default and is written.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public lOrders() As ETOrder
        
        ''' <summary>
        ''' Written after lOrders because of Order 6, under the same Nothing-omission rule.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=6)>  _
        Public lPositions() As ETPosition
        
        ''' <summary>
        ''' Last element, omitted while Nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sError As String
        
        ''' <summary>
        ''' Every reference member starts as Nothing and nStrategyID as 0, so only nStrategyID would
        ''' be sent until other fields are set.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores each argument as given. Both arrays are kept by reference, so later changes made
        ''' through the caller's arrays before serialization are what gets sent.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBroker As String, ByVal sAccountName As String, ByVal lOrders() As ETOrder, ByVal lPositions() As ETPosition, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.lOrders = lOrders
            Me.lPositions = lPositions
            Me.sError = sError
        End Sub
    End Class
    
End Namespace
