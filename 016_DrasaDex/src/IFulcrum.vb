' Declares the settings and state of a fulcrum for one instrument and timeframe: two date and
' price points, a fulcrum level with upper and lower cushion levels, a trading cushion with its
' own levels, and the rules and conditions for arming and trading. Dates record activation, expiry
' and the last analysis, and PeriodsActive and PeriodsRemaining count periods. Because the
' interface inherits IComparable, every implementer supplies CompareTo, so fulcrums can be sorted.
' Clone and Initialize each return an IFulcrum, and CopyProperties takes another fulcrum to copy
' its properties from.
Option Explicit On

''' <summary>
''' The enums are nested, so callers write IFulcrum.enuFulcrumState and so on, and each enum's own
''' Guid gives it a fixed COM identity separate from the interface's.
''' </summary>
<System.Runtime.InteropServices.Guid("28415E5C-C59E-4E62-8E95-A4DFA7D4EFD5")>
    Public Interface IFulcrum
    Inherits IComparable

    'UICOMPLETED
    <System.Runtime.InteropServices.Guid("35ABDDBE-3BBD-452C-B581-247CABEB5022")>
    Enum enuFulcrumState
        ''' <summary>
        ''' The state values start at 1, so a field of this type that was never assigned holds 0,
        ''' which matches no named state.
        ''' </summary>
        enuActive = 1
        enuArmed = 2
        enuFired = 3
        enuInTrade = 4
        enuExpired = 5
    End Enum

    'UICOMPLETED
    <System.Runtime.InteropServices.Guid("C2D97C54-C546-4633-AA54-7773D5304C67")>
    Enum enuFulcrumTradeRule
        ''' <summary>
        ''' This is a different enum type from enuFulcrumArmedRule even though both have the same
        ''' member names and the same values, 0 and 1, so moving a value from one to the other is a
        ''' conversion between types.
        ''' </summary>
        enuLastTradeCrossesLevel = 0
        enuBarClosesThruLevel = 1
    End Enum

    'UICOMPLETED
    <System.Runtime.InteropServices.Guid("41E9FC64-1E35-4747-A302-984595574C28")>
    Enum enuFulcrumArmedRule
        enuLastTradeCrossesLevel = 0
        enuBarClosesThruLevel = 1
    End Enum

    'UICOMPLETED
    <System.Runtime.InteropServices.Guid("87C92B55-6057-4926-9A42-09926F4E8C09")>
    Enum enuFulcrumTradeCondition
        ''' <summary>
        ''' Both ArmedCondition and TradeCondition use this enum; enuBoth, with value 2, covers long
        ''' and short together.
        ''' </summary>
        enuLong = 0
        enuShort = 1
        enuBoth = 2
    End Enum

    'UICOMPLETED
    Function Initialize() As IFulcrum

    'UICOMPLETED
    Function Clone() As IFulcrum

    'UICOMPLETED
    Sub CopyProperties(ByVal oFulcrum As IFulcrum)


    'UICOMPLETED
    Property FulcrumID() As Integer

    'UICOMPLETED
    Property State() As enuFulcrumState

    'UICOMPLETED
    Property AdjustPosition() As Boolean

    'UICOMPLETED
    Property ATRPeriods() As Integer

    'UICOMPLETED
    Property ArmedCondition() As enuFulcrumTradeCondition

    'UICOMPLETED
    Property Broker() As String

    'UICOMPLETED
    Property Symbol() As String

    'UICOMPLETED
    Property Country() As String

    'UICOMPLETED
    Property Exchange() As String

    'UICOMPLETED
    Property SymbolType() As enuSymbolType

    'UICOMPLETED
    Property Periodicity() As enuPeriodicity

    'UICOMPLETED
    Property Compression() As Short

    'UICOMPLETED
    Property Date1() As Date

    'UICOMPLETED
    Property Date2() As Date

    'UICOMPLETED
    Property DateActivated() As Date

    'UICOMPLETED
    Property DateExpired() As Date

    'UICOMPLETED
    Property DateLastAnalyzed() As Date


    'UICOMPLETED
    Property Price1() As Single

    'UICOMPLETED
    Property Price2() As Single

    'UICOMPLETED
    Property TradingCushionActive() As Boolean

    'UICOMPLETED
    Property TradingCushion() As Single

    'UICOMPLETED
    Property TradingCushionUnit() As IOrder.enuOffsetUnit

    'UICOMPLETED
    Property TradingUpperCushionLevel() As Single

    'UICOMPLETED
    Property TradingLowerCushionLevel() As Single

    'UICOMPLETED
    Property FulcrumCushionActive() As Boolean

    'UICOMPLETED
    Property FulcrumCushion() As Single

    'UICOMPLETED
    Property FulcrumCushionUnit() As IOrder.enuOffsetUnit

    'UICOMPLETED
    Property FulcrumUpperCushionLevel() As Single

    'UICOMPLETED
    Property FulcrumLowerCushionLevel() As Single

    'UICOMPLETED
    Property FulcrumLevel() As Single

    'UICOMPLETED
    Property RespectSignalDirection() As Boolean

    'UICOMPLETED
    Property AlwaysActive() As Boolean

    'UICOMPLETED
    Property PeriodsActive() As Integer

    'UICOMPLETED
    Property PeriodsRemaining() As Integer

    'UICOMPLETED
    Property AccountName() As String


    'UICOMPLETED
    Property InitialQuantity() As Single

    'UICOMPLETED
    Property TradePlan() As String

    'UICOMPLETED
    Property ArmedRule() As enuFulcrumArmedRule

    'UICOMPLETED
    Property TradeRule() As enuFulcrumTradeRule

    'UICOMPLETED
    Property TradeCondition() As enuFulcrumTradeCondition

    'UICOMPLETED
    Property ReActivateCount() As Integer

    'UICOMPLETED
    ReadOnly Property Active() As Boolean

    'UICOMPLETED
    Property ArmWithinZone() As Boolean

End Interface
