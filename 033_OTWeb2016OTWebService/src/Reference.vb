' Wraps the outcome of asynchronous web-service calls in event-argument objects, with one class
' per operation, each derived from AsyncCompletedEventArgs. Every class keeps the raw Object array
' passed to its Friend constructor. The error, cancellation flag and caller state go to the base
' class. Each public property first calls RaiseExceptionIfNecessary and then converts one fixed
' slot of that array to its declared type, so a failed or cancelled call shows up as an exception
' on the first read rather than as bad data. Slot 0 always backs Result, and later slots back the
' extra named values in the order they are declared.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' This completion carries a single Boolean in slot 0. DebuggerStepThrough makes the debugger step
''' over these members, and DesignerCategory("code") keeps the class out of a visual designer. The
''' same three attributes repeat on every class below, so these notes apply to them all.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SetDataFeedCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Holds the caller's array as given. Nothing here checks its length or element types, so
    ''' whoever builds it must put the Boolean at index 0, or Result throws when read.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend limits construction to code in the same assembly. The exception, cancelled and
    ''' userState arguments go straight to AsyncCompletedEventArgs, which exposes them as Error,
    ''' Cancelled and UserState and uses the first two to decide whether a read must throw.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            ' RaiseExceptionIfNecessary throws a TargetInvocationException wrapping Error when
            ' Error is set, and an InvalidOperationException when Cancelled is True. A handler
            ' should therefore check those two properties before touching Result.
            Me.RaiseExceptionIfNecessary
            ' With Option Strict Off, CType on an Object slot goes through the runtime conversion
            ' helpers. A boxed Boolean is unboxed, a Nothing slot yields False, and a value that
            ' cannot be converted throws InvalidCastException.
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Uses the same one-slot layout as the data-feed completion. results(0) must exist, so an empty
''' array makes Result throw IndexOutOfRangeException once the error and cancellation checks have
''' passed.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SetTradeTypeCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        ' The array is kept by reference, not copied, so later changes its creator makes to it
        ' show through Result.
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Carries only a Boolean outcome and has no message slot. A False Result therefore comes with no
''' explanatory text from this object.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SetOrderExecutionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Same single-Boolean layout. A Nothing in slot 0 reads as False and cannot be told apart from a
''' real False.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SetOrderExecutionByProductCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' The plain and Ex by-product completions share an identical one-Boolean layout, so a handler
''' written for one reads the other's Result the same way.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SetOrderExecutionByProductExCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' One Boolean slot. Reading Result on a cancelled call throws InvalidOperationException rather
''' than returning False.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SavePositionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Same one-slot layout as the position completion above. Only the class type tells the two apart.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SavePositionTransactionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Has four slots: 0 is Result as Boolean, 1 is nCustNum as Integer, 2 is sName as String and 3 is
''' asCDKeys as String(). A results array of length 3 lets the first three properties read normally
''' but makes asCDKeys throw IndexOutOfRangeException.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class GetCustInfoCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' Each getter repeats the error and cancellation check. Reading nCustNum alone on a failed
    ''' call therefore still throws instead of returning 0.
    ''' </summary>
    Public ReadOnly Property nCustNum() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    Public ReadOnly Property sName() As String
        Get
            Me.RaiseExceptionIfNecessary
            ' String slots are cast without conversion to text, so a Nothing slot comes back as
            ' Nothing.
            Return CType(Me.results(2),String)
        End Get
    End Property
    
    ''' <summary>
    ''' The cast hands back the stored array itself, not a copy. A caller that edits it changes what
    ''' any later read of asCDKeys sees, and a Nothing slot returns Nothing.
    ''' </summary>
    Public ReadOnly Property asCDKeys() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(3),String())
        End Get
    End Property
End Class

''' <summary>
''' Extends the GetCustInfo layout to six slots, and the indexes shift. sName is slot 4 here against
''' slot 2 there, and asCDKeys is slot 5 against 3, so index assumptions must not be carried between
''' the two classes.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class GetCustInfoExCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property nCustNum() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    ''' <summary>
    ''' Slot 2 holds a Boolean in this layout. A Nothing there reads as False, the same as a real
    ''' False.
    ''' </summary>
    Public ReadOnly Property bGXTrader() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' Returned exactly as stored in slot 3. Like every String slot here, a Nothing value stays
    ''' Nothing.
    ''' </summary>
    Public ReadOnly Property sNirvanaPW() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(3),String)
        End Get
    End Property
    
    Public ReadOnly Property sName() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(4),String)
        End Get
    End Property
    
    Public ReadOnly Property asCDKeys() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(5),String())
        End Get
    End Property
End Class

''' <summary>
''' Here Result is an Integer rather than a Boolean. It is read from slot 0, and anItemCodes comes
''' from slot 1.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class GetRegListCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' A Nothing in slot 0 converts to 0, and a boxed value of another numeric type is converted by
    ''' the runtime helpers. A value outside the Integer range throws OverflowException.
    ''' </summary>
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Integer)
        End Get
    End Property
    
    ''' <summary>
    ''' An array is cast, not converted element by element, so slot 1 must hold a real Integer
    ''' array. An array of any other element type throws InvalidCastException.
    ''' </summary>
    Public ReadOnly Property anItemCodes() As Integer()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Integer())
        End Get
    End Property
End Class

''' <summary>
''' Two slots: the Boolean Result and, in slot 1, sBrokerageKey.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class GetBrokerageKeyCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' Slot 1 is read whatever Result holds. The class does not tie the two together, so the
    ''' handler decides whether the key is meaningful when Result is False.
    ''' </summary>
    Public ReadOnly Property sBrokerageKey() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' One Boolean slot. Read it only after checking Error and Cancelled, or the getter throws.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class CurrentClubMemberCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Same single-Boolean layout as the other one-slot completions above.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class SendEmailCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' The only class whose Result is a Date. A Nothing in slot 0 converts to the default Date value
''' rather than throwing, so a missing value looks the same as that default.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class LoginUserCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Date
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Date)
        End Get
    End Property
End Class

''' <summary>
''' An Integer Result in slot 0 and two String arrays in slots 1 and 2. Nothing here relates the
''' lengths of asItems and asValues to each other or to Result, so a handler that indexes both must
''' check the lengths itself.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class GetEvvaLiaCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Integer)
        End Get
    End Property
    
    Public ReadOnly Property asItems() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String())
        End Get
    End Property
    
    ''' <summary>
    ''' Comes from slot 2. A results array of only two elements makes this getter throw
    ''' IndexOutOfRangeException while Result and asItems still read normally.
    ''' </summary>
    Public ReadOnly Property asValues() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String())
        End Get
    End Property
End Class

''' <summary>
''' The widest layout here, with eight slots. Slot 0 is an Integer Result and slot 1 is a Date,
''' followed by six arrays in slots 2 through 7: three of String (2, 3, 5) and three of Short (4, 6,
''' 7).
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class GetOmniDataCorrectionsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Integer)
        End Get
    End Property
    
    ''' <summary>
    ''' Slot 1 converts to Date in the same way as the login Result, so a Nothing there yields the
    ''' default Date.
    ''' </summary>
    Public ReadOnly Property dMostRecentPostedDate() As Date
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Date)
        End Get
    End Property
    
    Public ReadOnly Property asCountry() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String())
        End Get
    End Property
    
    Public ReadOnly Property asExchange() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(3),String())
        End Get
    End Property
    
    ''' <summary>
    ''' The element type must match exactly. An Integer() in slot 4 throws InvalidCastException even
    ''' if every element would fit in a Short.
    ''' </summary>
    Public ReadOnly Property anSymbolType() As Short()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(4),Short())
        End Get
    End Property
    
    Public ReadOnly Property asSymbol() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(5),String())
        End Get
    End Property
    
    Public ReadOnly Property anPeriodicity() As Short()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(6),Short())
        End Get
    End Property
    
    ''' <summary>
    ''' The last slot, 7. If the array has only seven elements, every other property reads normally
    ''' and this one alone throws.
    ''' </summary>
    Public ReadOnly Property anCompression() As Short()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(7),Short())
        End Get
    End Property
End Class

''' <summary>
''' Seven slots in order: Boolean Result, String() symbols, two Date() arrays, a Single() array, a
''' single Date in slot 5 and a String in slot 6. The four arrays are not checked against one
''' another for length.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class GetEarningsCalendarCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property asSymbol() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String())
        End Get
    End Property
    
    Public ReadOnly Property adDatePosted() As Date()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),Date())
        End Get
    End Property
    
    Public ReadOnly Property adExpectedReportDate() As Date()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(3),Date())
        End Get
    End Property
    
    ''' <summary>
    ''' A Single() in slot 4. A Double() stored there would throw InvalidCastException rather than
    ''' being narrowed.
    ''' </summary>
    Public ReadOnly Property afConsensusEstimate() As Single()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(4),Single())
        End Get
    End Property
    
    ''' <summary>
    ''' A scalar Date sits between the arrays and the message. Misplacing it by one index would
    ''' produce an InvalidCastException, since slot 4 holds an array.
    ''' </summary>
    Public ReadOnly Property dLastPostDate() As Date
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(5),Date)
        End Get
    End Property
    
    ''' <summary>
    ''' Read from slot 6. This text is plain data, so a False Result with a message here is a normal
    ''' completion, not an Error.
    ''' </summary>
    Public ReadOnly Property sErrorMsg() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(6),String)
        End Get
    End Property
End Class

''' <summary>
''' From here on, most classes pair a Boolean Result with an sError string. That text travels inside
''' results and never affects RaiseExceptionIfNecessary, which looks only at Error and Cancelled.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderNewStrategyCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' Five slots: Boolean, Integer count, Integer() IDs, String() names and a String error.
''' nStrategyCount is its own slot and is not derived from the arrays, so nothing here makes it
''' equal either array's Length. A count of 3 could arrive alongside arrays of 2.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderGetStrategyNamesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property nStrategyCount() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    ''' <summary>
    ''' Cast from slot 2 with no check that it matches lStrategyNames in length.
    ''' </summary>
    Public ReadOnly Property lStrategyIDs() As Integer()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),Integer())
        End Get
    End Property
    
    Public ReadOnly Property lStrategyNames() As String()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(3),String())
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(4),String)
        End Get
    End Property
End Class

''' <summary>
''' Slot 1 holds an array of CStrategyName and needs that exact element type for the cast to
''' succeed. sError therefore sits in slot 2, not slot 1.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderGetStrategiesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property lStrategies() As CStrategyName()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),CStrategyName())
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

''' <summary>
''' A two-slot layout of Boolean Result then sError, the same as the new-strategy completion.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderRenameStrategyCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' Also Boolean then sError. sError can be read on a False Result without any exception.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderSaveAccountCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' Same two-slot layout. Both getters throw once Error is set, so the message in sError is not
''' reachable after a transport failure.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderSavePositionCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' The three order completions that follow are laid out identically as Boolean then sError. Only
''' the class type tells them apart.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderSaveOrderCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' Same layout as the first order completion, with sError at index 1.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderSaveOrder2CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' Same layout again. Results arrays are interchangeable among the three order classes.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderSaveOrder3CompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),String)
        End Get
    End Property
End Class

''' <summary>
''' Three slots, with an array of ETPosition in slot 1 between the Boolean Result and sError.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderVerifyOpenPositionsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' The cast returns the stored array by reference and requires exactly ETPosition elements. A
    ''' Nothing slot comes back as Nothing rather than as an empty array.
    ''' </summary>
    Public ReadOnly Property lAbandonedPositions() As ETPosition()
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),ETPosition())
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

''' <summary>
''' Unlike the neighbouring strategy completions, this one has no sError slot. Only slot 0 is read.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderStrategyHasNonSimulatedTradesCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Boolean Result, Integer nTradeCount and sError in slots 0 to 2.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderStrategyTradeCountOfFundingStyleCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' A Nothing in slot 1 converts to 0, which reads the same as a true count of zero.
    ''' </summary>
    Public ReadOnly Property nTradeCount() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class

''' <summary>
''' Laid out exactly like the funding-style count completion above, so the two differ only in type.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.0.30319.34209")>  _
Public Class EliteTraderStrategyTradeCountNotOfFundingStyleCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' Integer conversion applies here too. A boxed Long above Integer.MaxValue in slot 1 would
    ''' throw OverflowException on read.
    ''' </summary>
    Public ReadOnly Property nTradeCount() As Integer
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Integer)
        End Get
    End Property
    
    Public ReadOnly Property sError() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(2),String)
        End Get
    End Property
End Class
