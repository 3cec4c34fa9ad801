' Defines the message shapes exchanged with a remote service through System.ServiceModel for
' renaming a strategy and for saving account and position snapshots. Each operation has a request
' wrapper and a response wrapper, both marked as unwrapped message contracts. In each wrapper, the
' single Body field becomes the SOAP body element under the service's XML namespace. The body
' classes are data contracts, and their DataMember Order values fix the element sequence on the
' wire. Operations come in pairs, one prefixed EliteTrader and one not, whose bodies carry
' identical fields and differ only in the element names the wrappers put on the wire. Option
' Strict Off in this file permits implicit narrowing conversions and late binding, while Option
' Explicit On still requires every variable to be declared.
Option Strict Off
Option Explicit On

Namespace ETWebService
    
    '''<summary>
    '''Renames the strategy given a strategy ID.
    '''</summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class EliteTraderRenameStrategyRequestBody
        
        '''<summary>
        '''Login
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        '''<summary>
        '''Password
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        '''<summary>
        '''Strategy ID
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        '''<summary>
        '''The new strategy name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sNewStrategyName As String
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        ''' <summary>
        ''' Parameterless construction leaves every String field Nothing and nStrategyID at 0.
        ''' Because the strings are marked EmitDefaultValue:=false, any left Nothing are dropped
        ''' from the XML body. nStrategyID keeps the default emission rule, so an unset ID is sent
        ''' as 0 rather than left out.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameters follow the same sequence as DataMember Order 0 to 4, so positional arguments
        ''' map one to one onto the wire order. sNirvanaID, sNirvanaPW and sNewStrategyName are all
        ''' String, so swapping two of them still compiles; named arguments make such a slip
        ''' visible.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sNewStrategyName As String, ByVal sError As String)
            MyBase.New
            ' Me is required on each assignment because the parameters share the field names and
            ' shadow them inside the constructor.
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sNewStrategyName = sNewStrategyName
            ' sError belongs to the request contract at Order 4, and passing Nothing keeps that
            ' element out of the outgoing XML entirely.
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' With IsWrapped false, no extra wrapper element is added around the body members. The one
    ''' Body member below therefore becomes the whole SOAP body content, under the element name
    ''' given in its MessageBodyMember attribute.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderRenameStrategyResponse
        
        ''' <summary>
        ''' Incoming XML must carry this element name and namespace for its content to be read into
        ''' Body. The name is set here explicitly and is independent of the class name.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderRenameStrategyResponse", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.EliteTraderRenameStrategyResponseBody
        
        ''' <summary>
        ''' Body starts as Nothing until a response is read into it or a caller assigns it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The body type is a class, so this stores the caller's reference, not a copy; later
        ''' changes to that body object are visible through this wrapper.
        ''' </summary>
        Public Sub New(ByVal Body As MelveNo.ETWebService.EliteTraderRenameStrategyResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Response payload for the prefixed rename. EliteTraderRenameStrategyResult at Order 0
    ''' precedes sError at Order 1, and the incoming XML must follow this order for both members to
    ''' be read.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class EliteTraderRenameStrategyResponseBody
        
        '''<summary>
        '''Boolean variable that specifics if Strategy saved with the new Strategy Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderRenameStrategyResult As Boolean
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        ''' <summary>
        ''' Defaults are False and Nothing. Nothing is also what a reader sees for sError when the
        ''' response omits it, since that member is written only when it is not Nothing.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Lets a caller build a response directly, for example New
        ''' EliteTraderRenameStrategyResponseBody(False, "text"), without a round trip to the
        ''' service.
        ''' </summary>
        Public Sub New(ByVal EliteTraderRenameStrategyResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderRenameStrategyResult = EliteTraderRenameStrategyResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for the non-prefixed rename, sent as the RenameStrategy element.
    ''' DebuggerStepThrough makes the debugger step over its members, and EditorBrowsable Advanced
    ''' lets editors hide the type from default completion lists.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RenameStrategyRequest
        
        ''' <summary>
        ''' The login, strategy ID and new name travel only inside this one member, so it has to be
        ''' set before the request is sent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RenameStrategy", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.RenameStrategyRequestBody
        
        ''' <summary>
        ''' Leaves Body as Nothing; assign a RenameStrategyRequestBody before the request is used.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.RenameStrategyRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Field for field the same as EliteTraderRenameStrategyRequestBody, with identical names,
    ''' types, Order numbers and EmitDefaultValue settings. Only the element name chosen by
    ''' RenameStrategyRequest differs. A field added to one layout is not carried by the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class RenameStrategyRequestBody
        
        '''<summary>
        '''Login
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        '''<summary>
        '''Password
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        '''<summary>
        '''Strategy ID
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        '''<summary>
        '''The new strategy name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sNewStrategyName As String
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sError As String
        
        ''' <summary>
        ''' New instances start with nStrategyID at 0. That value is always serialised, because
        ''' integer members keep the default EmitDefaultValue of true.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Argument order equals DataMember Order 0 to 4: login, password, strategy ID, new name,
        ''' error.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sNewStrategyName As String, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sNewStrategyName = sNewStrategyName
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for the non-prefixed rename. Because IsWrapped is false, the
    ''' RenameStrategyResponse element is expected directly inside the SOAP body, with no outer
    ''' wrapper element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class RenameStrategyResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="RenameStrategyResponse", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.RenameStrategyResponseBody
        
        ''' <summary>
        ''' Leaves Body as Nothing until the reply content is read into it.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.RenameStrategyResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' RenameStrategyResult is always written, False included, because only the String member opts
    ''' out of default emission. sError appears only when it is not Nothing, so callers should test
    ''' it for Nothing before reading its text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class RenameStrategyResponseBody
        
        '''<summary>
        '''Boolean variable that specifics if Strategy saved with the new Strategy Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public RenameStrategyResult As Boolean
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Pairs the Boolean outcome with an optional message; passing Nothing for sError yields a
        ''' body whose XML holds only the result element.
        ''' </summary>
        Public Sub New(ByVal RenameStrategyResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.RenameStrategyResult = RenameStrategyResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps the account snapshot under the EliteTraderSaveAccount element. The same body layout
    ''' also exists as SaveAccountRequestBody for the non-prefixed operation.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSaveAccountRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSaveAccount", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.EliteTraderSaveAccountRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the caller's body object by reference, so it can still be adjusted after wrapping
        ''' and before sending.
        ''' </summary>
        Public Sub New(ByVal Body As MelveNo.ETWebService.EliteTraderSaveAccountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Account snapshot. The four String members at Orders 0 to 3 are dropped when Nothing. The six
    ''' Double amounts at Orders 4 to 9 are always written, so a figure never set is sent as 0 and
    ''' looks the same on the wire as a real zero balance.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class EliteTraderSaveAccountRequestBody
        
        '''<summary>
        '''Login
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        '''<summary>
        '''Password
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        '''<summary>
        '''Broker
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sBroker As String
        
        '''<summary>
        '''Account Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sAccountName As String
        
        '''<summary>
        '''Current Cash
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nCurrentCash As Double
        
        '''<summary>
        '''Current Buying Power
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public nCurrentBuyingPower As Double
        
        '''<summary>
        '''Current Equity
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nCurrentEquity As Double
        
        '''<summary>
        '''Margin
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public nMargin As Double
        
        '''<summary>
        '''Long Positions
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public nLongPositionsValue As Double
        
        '''<summary>
        '''Short Positions
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nShortPositionsValue As Double
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public sError As String
        
        ''' <summary>
        ''' After this constructor all six Double fields are 0 and all String fields are Nothing.
        ''' Set each amount explicitly, since every amount left unset is still sent as 0.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Eleven positional parameters in Order sequence. nCurrentCash through
        ''' nShortPositionsValue are six consecutive Doubles, so transposing two of them, such as
        ''' cash and buying power, compiles and sends the values under the wrong element names.
        ''' Named arguments guard against that.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sBroker As String, ByVal sAccountName As String, ByVal nCurrentCash As Double, ByVal nCurrentBuyingPower As Double, ByVal nCurrentEquity As Double, ByVal nMargin As Double, ByVal nLongPositionsValue As Double, ByVal nShortPositionsValue As Double, ByVal sError As String)
            MyBase.New
            ' String arguments may be Nothing; a Nothing login or password simply leaves that
            ' element out of the request.
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            ' Amounts are stored exactly as passed. Nothing here relates them to each other; for
            ' example, equity is not recomputed from cash and the position values.
            Me.nCurrentCash = nCurrentCash
            Me.nCurrentBuyingPower = nCurrentBuyingPower
            Me.nCurrentEquity = nCurrentEquity
            Me.nMargin = nMargin
            Me.nLongPositionsValue = nLongPositionsValue
            Me.nShortPositionsValue = nShortPositionsValue
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries the reply to EliteTraderSaveAccount, read from the EliteTraderSaveAccountResponse
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSaveAccountResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSaveAccountResponse", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.EliteTraderSaveAccountResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.EliteTraderSaveAccountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outcome of an account save: a Boolean at Order 0 that is always present, and an optional
    ''' message at Order 1.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class EliteTraderSaveAccountResponseBody
        
        '''<summary>
        '''Boolean variable that specifics if Account saved
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderSaveAccountResult As Boolean
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets both members in one step; a True result with a Nothing message produces XML
        ''' containing only the result element.
        ''' </summary>
        Public Sub New(ByVal EliteTraderSaveAccountResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderSaveAccountResult = EliteTraderSaveAccountResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing wrapper for the non-prefixed account save, emitted as the SaveAccount element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SaveAccountRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SaveAccount", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.SaveAccountRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.SaveAccountRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Identical in fields, types and order to EliteTraderSaveAccountRequestBody, so values can be
    ''' copied across member by member when switching between the two operations.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class SaveAccountRequestBody
        
        '''<summary>
        '''Login
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        '''<summary>
        '''Password
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        '''<summary>
        '''Broker
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=2)>  _
        Public sBroker As String
        
        '''<summary>
        '''Account Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sAccountName As String
        
        '''<summary>
        '''Current Cash
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=4)>  _
        Public nCurrentCash As Double
        
        '''<summary>
        '''Current Buying Power
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=5)>  _
        Public nCurrentBuyingPower As Double
        
        '''<summary>
        '''Current Equity
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nCurrentEquity As Double
        
        '''<summary>
        '''Margin
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=7)>  _
        Public nMargin As Double
        
        '''<summary>
        '''Long Positions
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=8)>  _
        Public nLongPositionsValue As Double
        
        '''<summary>
        '''Short Positions
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nShortPositionsValue As Double
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=10)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Same eleven-argument sequence as the EliteTraderSaveAccountRequestBody constructor,
        ''' which keeps call sites interchangeable between the two operations apart from the type
        ''' name.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal sBroker As String, ByVal sAccountName As String, ByVal nCurrentCash As Double, ByVal nCurrentBuyingPower As Double, ByVal nCurrentEquity As Double, ByVal nMargin As Double, ByVal nLongPositionsValue As Double, ByVal nShortPositionsValue As Double, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.sBroker = sBroker
            Me.sAccountName = sAccountName
            Me.nCurrentCash = nCurrentCash
            Me.nCurrentBuyingPower = nCurrentBuyingPower
            Me.nCurrentEquity = nCurrentEquity
            Me.nMargin = nMargin
            Me.nLongPositionsValue = nLongPositionsValue
            Me.nShortPositionsValue = nShortPositionsValue
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for SaveAccount; its body is read from the SaveAccountResponse element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SaveAccountResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SaveAccountResponse", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.SaveAccountResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.SaveAccountResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' SaveAccountResult defaults to False, so a body whose result was never filled in reports that
    ''' the account was not saved.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class SaveAccountResponseBody
        
        '''<summary>
        '''Boolean variable that specifics if Account saved
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SaveAccountResult As Boolean
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Builds the reply in one call, for example New SaveAccountResponseBody(True, Nothing).
        ''' </summary>
        Public Sub New(ByVal SaveAccountResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.SaveAccountResult = SaveAccountResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Wraps a position snapshot sent as the EliteTraderSavePosition element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSavePositionRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSavePosition", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.EliteTraderSavePositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.EliteTraderSavePositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Position snapshot with 22 members at Orders 0 to 21. Strings are omitted when Nothing, but
    ''' every numeric and Date member is always written. For example, a position whose dExitDate is
    ''' never set is sent with Date's default of 1 January 0001 instead of leaving the element out.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class EliteTraderSavePositionRequestBody
        
        '''<summary>
        '''Login
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        '''<summary>
        '''Password
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        '''<summary>
        '''Strategy ID
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        '''<summary>
        '''Broker Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBrokerName As String
        
        '''<summary>
        '''Account Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        '''<summary>
        '''Symbol
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sSymbol As String
        
        '''<summary>
        '''Symbol type - Base Stock=0; Options=1; Future=2
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nSymbolType As Short
        
        '''<summary>
        '''Country
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sCountry As String
        
        '''<summary>
        '''Exchange
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public sExchange As String
        
        '''<summary>
        '''Funding Requirement
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nFundingStyle As Short
        
        '''<summary>
        '''Date When Entry is Filled
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public dEntryDate As Date
        
        '''<summary>
        '''Date When Exit is Filled
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public dExitDate As Date
        
        '''<summary>
        '''Initial Transaction Price
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public nEntryPrice As Double
        
        '''<summary>
        '''Exit Price When Quantity goes to Zero
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public nExitPrice As Double
        
        '''<summary>
        '''Initial Value of the New Quantity For The Symbol
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public nEntryEquity As Double
        
        '''<summary>
        '''Quantity Available For Closing
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)>  _
        Public nCloseableQuantity As Single
        
        '''<summary>
        '''Quantity from Pending Buy Order
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)>  _
        Public nPendingBuyQuantity As Single
        
        '''<summary>
        '''Quantity from Pending Sell Order
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)>  _
        Public nPendingSellQuantity As Single
        
        '''<summary>
        '''Last Execution Price
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)>  _
        Public nLastExecutionPrice As Double
        
        '''<summary>
        '''Current Unrealized P&amp;L
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)>  _
        Public nCurrentPL As Double
        
        '''<summary>
        '''Current Realized P&amp;L
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)>  _
        Public nRealizedPL As Double
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=21)>  _
        Public sError As String
        
        ''' <summary>
        ''' Starts with both Dates at 1 January 0001 and every quantity, price and P&amp;L at 0; any
        ''' of these left unassigned still reaches the service with those values.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' The 22 parameters follow Order 0 to 21. Several neighbours share a type, such as
        ''' dEntryDate and dExitDate, nEntryPrice and nExitPrice, and the three Single quantities,
        ''' so a transposition compiles; named arguments help keep them straight.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBrokerName As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal sExchange As String, ByVal nFundingStyle As Short, ByVal dEntryDate As Date, ByVal dExitDate As Date, ByVal nEntryPrice As Double, ByVal nExitPrice As Double, ByVal nEntryEquity As Double, ByVal nCloseableQuantity As Single, ByVal nPendingBuyQuantity As Single, ByVal nPendingSellQuantity As Single, ByVal nLastExecutionPrice As Double, ByVal nCurrentPL As Double, ByVal nRealizedPL As Double, ByVal sError As String)
            MyBase.New
            ' Login and password use EmitDefaultValue false, so Nothing for either sends no
            ' element for it at all.
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBrokerName = sBrokerName
            Me.sAccountName = sAccountName
            Me.sSymbol = sSymbol
            ' nSymbolType and nFundingStyle are stored unchecked, so a Short outside the values
            ' listed in the field comments is passed on unchanged.
            Me.nSymbolType = nSymbolType
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.nFundingStyle = nFundingStyle
            Me.dEntryDate = dEntryDate
            Me.dExitDate = dExitDate
            Me.nEntryPrice = nEntryPrice
            Me.nExitPrice = nExitPrice
            Me.nEntryEquity = nEntryEquity
            ' The three quantities are Single, holding about seven significant digits. For
            ' example, 16,777,217 is stored as 16,777,216, and a fraction such as 0.1 is held only
            ' approximately.
            Me.nCloseableQuantity = nCloseableQuantity
            Me.nPendingBuyQuantity = nPendingBuyQuantity
            Me.nPendingSellQuantity = nPendingSellQuantity
            Me.nLastExecutionPrice = nLastExecutionPrice
            Me.nCurrentPL = nCurrentPL
            Me.nRealizedPL = nRealizedPL
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for EliteTraderSavePosition, read from the EliteTraderSavePositionResponse
    ''' element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSavePositionResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSavePositionResponse", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.EliteTraderSavePositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.EliteTraderSavePositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Outcome of a position save: the Boolean is always present, and the message only when it is
    ''' not Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class EliteTraderSavePositionResponseBody
        
        '''<summary>
        '''Boolean variable that specifics if Position saved
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public EliteTraderSavePositionResult As Boolean
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Sets the result and message together, matching Order 0 and 1.
        ''' </summary>
        Public Sub New(ByVal EliteTraderSavePositionResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.EliteTraderSavePositionResult = EliteTraderSavePositionResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Outgoing wrapper for the non-prefixed position save, sent as the SavePosition element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SavePositionRequest
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SavePosition", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.SavePositionRequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.SavePositionRequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Same 22-member layout as EliteTraderSavePositionRequestBody, including the Short, Single and
    ''' Date types and their Order numbers, so both operations carry identical position data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class SavePositionRequestBody
        
        '''<summary>
        '''Login
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=0)>  _
        Public sNirvanaID As String
        
        '''<summary>
        '''Password
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sNirvanaPW As String
        
        '''<summary>
        '''Strategy ID
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=2)>  _
        Public nStrategyID As Integer
        
        '''<summary>
        '''Broker Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=3)>  _
        Public sBrokerName As String
        
        '''<summary>
        '''Account Name
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=4)>  _
        Public sAccountName As String
        
        '''<summary>
        '''Symbol
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=5)>  _
        Public sSymbol As String
        
        '''<summary>
        '''Symbol type - Base Stock=0; Options=1; Future=2
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=6)>  _
        Public nSymbolType As Short
        
        '''<summary>
        '''Country
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=7)>  _
        Public sCountry As String
        
        '''<summary>
        '''Exchange
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=8)>  _
        Public sExchange As String
        
        '''<summary>
        '''Funding Requirement
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=9)>  _
        Public nFundingStyle As Short
        
        '''<summary>
        '''Date When Entry is Filled
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=10)>  _
        Public dEntryDate As Date
        
        '''<summary>
        '''Date When Exit is Filled
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=11)>  _
        Public dExitDate As Date
        
        '''<summary>
        '''Initial Transaction Price
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=12)>  _
        Public nEntryPrice As Double
        
        '''<summary>
        '''Exit Price When Quantity goes to Zero
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=13)>  _
        Public nExitPrice As Double
        
        '''<summary>
        '''Initial Value of the New Quantity For The Symbol
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=14)>  _
        Public nEntryEquity As Double
        
        '''<summary>
        '''Quantity Available For Closing
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=15)>  _
        Public nCloseableQuantity As Single
        
        '''<summary>
        '''Quantity from Pending Buy Order
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=16)>  _
        Public nPendingBuyQuantity As Single
        
        '''<summary>
        '''Quantity from Pending Sell Order
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=17)>  _
        Public nPendingSellQuantity As Single
        
        '''<summary>
        '''Last Execution Price
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=18)>  _
        Public nLastExecutionPrice As Double
        
        '''<summary>
        '''Current Unrealized P&amp;L
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=19)>  _
        Public nCurrentPL As Double
        
        '''<summary>
        '''Current Realized P&amp;L
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=20)>  _
        Public nRealizedPL As Double
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=21)>  _
        Public sError As String
        
        ''' <summary>
        ''' Fresh instances carry default Dates and zero amounts. These are serialised like real
        ''' values, because only the String members opt out of default emission.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Parameter sequence matches Order 0 to 21 and matches the
        ''' EliteTraderSavePositionRequestBody constructor exactly.
        ''' </summary>
        Public Sub New(ByVal sNirvanaID As String, ByVal sNirvanaPW As String, ByVal nStrategyID As Integer, ByVal sBrokerName As String, ByVal sAccountName As String, ByVal sSymbol As String, ByVal nSymbolType As Short, ByVal sCountry As String, ByVal sExchange As String, ByVal nFundingStyle As Short, ByVal dEntryDate As Date, ByVal dExitDate As Date, ByVal nEntryPrice As Double, ByVal nExitPrice As Double, ByVal nEntryEquity As Double, ByVal nCloseableQuantity As Single, ByVal nPendingBuyQuantity As Single, ByVal nPendingSellQuantity As Single, ByVal nLastExecutionPrice As Double, ByVal nCurrentPL As Double, ByVal nRealizedPL As Double, ByVal sError As String)
            MyBase.New
            Me.sNirvanaID = sNirvanaID
            Me.sNirvanaPW = sNirvanaPW
            Me.nStrategyID = nStrategyID
            Me.sBrokerName = sBrokerName
            Me.sAccountName = sAccountName
            Me.sSymbol = sSymbol
            Me.nSymbolType = nSymbolType
            Me.sCountry = sCountry
            Me.sExchange = sExchange
            Me.nFundingStyle = nFundingStyle
            ' Both dates are copied as given; no check here requires dExitDate to follow
            ' dEntryDate.
            Me.dEntryDate = dEntryDate
            Me.dExitDate = dExitDate
            Me.nEntryPrice = nEntryPrice
            Me.nExitPrice = nExitPrice
            Me.nEntryEquity = nEntryEquity
            Me.nCloseableQuantity = nCloseableQuantity
            Me.nPendingBuyQuantity = nPendingBuyQuantity
            Me.nPendingSellQuantity = nPendingSellQuantity
            Me.nLastExecutionPrice = nLastExecutionPrice
            Me.nCurrentPL = nCurrentPL
            Me.nRealizedPL = nRealizedPL
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Reply wrapper for SavePosition, read from the SavePositionResponse element.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class SavePositionResponse
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="SavePositionResponse", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.SavePositionResponseBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        Public Sub New(ByVal Body As MelveNo.ETWebService.SavePositionResponseBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
    ''' <summary>
    ''' Follows the pattern of every response body in this namespace: a Boolean at Order 0 that is
    ''' always written, and a String at Order 1 that is dropped when Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://fenvelio.com/")>  _
    Public Class SavePositionResponseBody
        
        '''<summary>
        '''Boolean variable that specifics if Position saved
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(Order:=0)>  _
        Public SavePositionResult As Boolean
        
        '''<summary>
        '''Error Message
        '''</summary>
        <System.Runtime.Serialization.DataMemberAttribute(EmitDefaultValue:=false, Order:=1)>  _
        Public sError As String
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Builds a response directly; for instance, New SavePositionResponseBody(True, Nothing)
        ''' serialises to a body holding only the result element.
        ''' </summary>
        Public Sub New(ByVal SavePositionResult As Boolean, ByVal sError As String)
            MyBase.New
            Me.SavePositionResult = SavePositionResult
            Me.sError = sError
        End Sub
    End Class
    
    ''' <summary>
    ''' Request wrapper for the EliteTraderSaveOrder3 element. It uses the same unwrapped pattern as
    ''' the other request wrappers, with all content carried by the one Body member.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(IsWrapped:=false)>  _
    Public Class EliteTraderSaveOrder3Request
        
        <System.ServiceModel.MessageBodyMemberAttribute(Name:="EliteTraderSaveOrder3", [Namespace]:="http://fenvelio.com/", Order:=0)>  _
        Public Body As MelveNo.ETWebService.EliteTraderSaveOrder3RequestBody
        
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Keeps the caller's body object by reference, as the other wrappers do.
        ''' </summary>
        Public Sub New(ByVal Body As MelveNo.ETWebService.EliteTraderSaveOrder3RequestBody)
            MyBase.New
            Me.Body = Body
        End Sub
    End Class
    
End Namespace
