' Exposes one IOrder as read-only properties and one dump function. Each property carries the
' CProperty and COTLanguageFunctions attributes, built from the shared category and namespace
' constants. The constructor stores the order in moOrder, and every getter then takes the same
' path. It checks OTStarted(). If that is false, it logs a critical translated message and returns
' a fixed default. Otherwise it reads one member of moOrder and returns it directly, compares it
' with an enum member, or converts it. Exceptions accepted by the native-exception filter are
' logged and swallowed, others propagate, and _Dump builds its text by reading the other
' properties in turn.
Option Explicit On
Option Strict On
Imports DrasaDex
Imports Editor

''' <summary>
''' Holds no state besides moOrder and caches nothing, so each property reflects what the wrapped
''' IOrder reports at the moment of the read. Two reads of the same property can therefore differ if
''' the wrapped order's values differ between them.
''' </summary>
Public Class OrderObject

    ''' <summary>
    ''' Every CProperty in this class passes this constant as its third argument, so changing its
    ''' text changes the category argument of all the properties here together.
    ''' </summary>
    <CLSCompliant(False)> Public Const _CATEGORY As String = "Order Object"
    ''' <summary>
    ''' Passed as the last CProperty argument on every attributed property. It is private because
    ''' only those attribute arguments use it.
    ''' </summary>
    Private Const _NAMESPACE As String = "oOrder"

    ''' <summary>
    ''' Assigned only in the constructor and never reassigned in this class. Every guarded getter
    ''' dereferences it once OTStarted() returns True, so it must hold an order by then.
    ''' </summary>
    Private moOrder As IOrder

#Region "Properties"

    ''' <summary>
    ''' Returns the wrapped order's Symbol unchanged. Like every guarded property below, it first
    ''' checks OTStarted() and returns a type-specific default instead of touching moOrder; here the
    ''' default is "".
    ''' </summary>
    <CProperty("Symbol", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property Symbol() As String
        Get
            ' Declared outside the Try so the same variable can be handed to the exception filter
            ' and then read in the Catch body. It starts empty so the log text is still a valid
            ' string if the filter leaves it unchanged.
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                ' Runs before any access to moOrder, so when it fails the wrapped order is never
                ' read and the caller gets a default value rather than an exception.
                If Not OTStarted() Then
                    ' Logged on every call, so a script that reads ten properties before starting
                    ' gets ten critical entries, not one.
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If
                Return moOrder.Symbol
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                ' VB fills Err.Number and Err.Description when the Catch is entered. The stack
                ' trace and native info are joined with blank lines into one detail string. After
                ' logging, the getter ends without a Return, so VB yields the type's default
                ' value: Nothing for String, False for Boolean, 0 for numbers, Date.MinValue for
                ' dates.
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns moOrder.Country unchanged, with the same guard, default "" and filtered logging as
    ''' Symbol.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("Country", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property Country() As String
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If
                Return moOrder.Country
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returns moOrder.Exchange unchanged. An empty result can mean either a not-started call or an
    ''' empty exchange on the order.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("Exchange", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property Exchange() As String
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If
                Return moOrder.Exchange
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Unlike the attributed properties, it has no Try/Catch, so any exception from
    ''' moOrder.SymbolType reaches the caller directly. It also carries neither CProperty nor
    ''' COTLanguageFunctions.
    ''' </summary>
    <CLSCompliant(False)> Public ReadOnly Property _SymbolType() As enuSymbolType
        Get
            If Not OTStarted() Then
                _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                ' Option Strict needs the explicit CType to turn -1 into enuSymbolType. A caller
                ' can tell this not-started result apart only if no enuSymbolType member has the
                ' value -1.
                Return CType(-1, enuSymbolType)
            End If
            Return moOrder.SymbolType
        End Get
    End Property

    ''' <summary>
    ''' The order number is returned as the String the order gives, with no parsing or trimming.
    ''' </summary>
    <CProperty("OrderNumber", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property OrderNumber() As String
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return ""
                End If
                Return moOrder.OrderNumber
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reports size only, never sign. A Quantity of -200 comes back as 200 and 150 stays 150, so
    ''' the side of the order has to be read from IsBuyOrder, IsSellOrder, IsSellShortOrder or
    ''' IsCoverOrder.
    ''' </summary>
    <CProperty("Shares", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property Shares() As Single
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    ' A not-started call returns 0, which a caller cannot tell apart from a
                    ' genuine zero quantity.
                    Return 0
                End If
                ' abs because Shares could be negative here
                Return Math.Abs(moOrder.Quantity)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' True only when OrderAction equals enuBuy. The four action properties each compare
    ''' OrderAction with a different enuOrderAction member.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("IsBuyOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property IsBuyOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    ' False is also the not-started value, so a False result alone does not show
                    ' that the order is not a buy.
                    Return False
                End If
                Return (moOrder.OrderAction = IOrder.enuOrderAction.enuBuy)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Compares against enuSell only. An order whose action is enuSellShort answers False here and
    ''' True in IsSellShortOrder, so code wanting any selling action must check both.
    ''' </summary>
    <CProperty("IsSellOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsSellOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderAction = IOrder.enuOrderAction.enuSell)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tests enuSellShort. _Dump does not include this flag, so a short sale shows there as False
    ''' for both buy and sell.
    ''' </summary>
    <CProperty("IsSellShortOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsSellShortOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderAction = IOrder.enuOrderAction.enuSellShort)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tests enuCover. Like IsSellShortOrder, this flag does not appear in the _Dump output.
    ''' </summary>
    <CProperty("IsCoverOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsCoverOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderAction = IOrder.enuOrderAction.enuCover)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Matches plain enuLimit only. An enuLimitOpen order answers False here and True in
    ''' IsLimitOnOpenOrder.
    ''' </summary>
    <CProperty("IsLimitOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsLimitOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderType = IOrder.enuOrderType.enuLimit)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tests enuLimitOpen. _Dump prints it as the LO entry of its order-type group.
    ''' </summary>
    <CProperty("IsLimitOnOpenOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsLimitOnOpenOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderType = IOrder.enuOrderType.enuLimitOpen)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Each order-type property compares OrderType with one enuOrderType member. The stop level
    ''' itself comes from StopPrice, not from this flag.
    ''' </summary>
    <CProperty("IsStopMarketOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsStopMarketOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderType = IOrder.enuOrderType.enuStopMarket)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tests enuStopLimit. The limit and stop levels of such an order are read through LimitPrice
    ''' and StopPrice.
    ''' </summary>
    <CProperty("IsStopLimitOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsStopLimitOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderType = IOrder.enuOrderType.enuStopLimit)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Plain enuMarket only. The open and close variants are tested by IsMarketOnOpenOrder and
    ''' IsMarketOnCloseOrder.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("IsMarketOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property IsMarketOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderType = IOrder.enuOrderType.enuMarket)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tests enuMarketOpen, printed as the MO entry in _Dump.
    ''' </summary>
    <CProperty("IsMarketOnOpenOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsMarketOnOpenOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderType = IOrder.enuOrderType.enuMarketOpen)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tests enuMarketClose. This is the one order-type flag that _Dump leaves out of its OrderType
    ''' group.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("IsMarketOnCloseOrder", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property IsMarketOnCloseOrder() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.OrderType = IOrder.enuOrderType.enuMarketClose)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The four time-in-force properties compare TimeInForce with enuGTC, enuDay, enuDayPlus and
    ''' enuIOC respectively. _Dump prints them in that order under the label G, D, D+, I.
    ''' </summary>
    <CProperty("IsGTCTIF", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsGTCTIF() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.TimeInForce = IOrder.enuTimeInForce.enuGTC)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Tests enuDay. It is separate from IsDayPlusTIF, so a day-plus order answers False here.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("IsDayTIF", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property IsDayTIF() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.TimeInForce = IOrder.enuTimeInForce.enuDay)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    <COTLanguageFunctions(), CProperty("IsDayPlusTIF", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property IsDayPlusTIF() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.TimeInForce = IOrder.enuTimeInForce.enuDayPlus)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    <CProperty("IsIOCTIF", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property IsIOCTIF() As Boolean
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return False
                End If
                Return (moOrder.TimeInForce = IOrder.enuTimeInForce.enuIOC)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Returned as the order gives it, without the zero-date mapping that ExecutionDate applies.
    ''' </summary>
    <CProperty("OrderDate", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property OrderDate() As Date
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    ' #1/1/1970# is the not-started value for both date properties. A caller
                    ' testing for that case has to compare against it, not against Date.MinValue.
                    Return #1/1/1970#
                End If
                Return moOrder.OrderDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same guard as OrderDate, plus a mapping of the zero date on the executed value.
    ''' </summary>
    <CProperty("ExecutionDate", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property ExecutionDate() As Date
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return #1/1/1970#
                End If
                ' #12/30/1899# is day zero of the OLE Automation date scale, so an ExecutionDate
                ' holding exactly that value is mapped to #1/1/1970#. For example, 12/30/1899
                ' 00:00 returns 1/1/1970, while 12/30/1899 09:30 does not match and is returned as
                ' is.
                If moOrder.ExecutionDate = #12/30/1899# Then Return #1/1/1970#
                Return moOrder.ExecutionDate
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Reads LastPrice, not LimitPrice or ExecutionPrice, and narrows it with CSng as Option Strict
    ''' requires. If the source is a Double, 1234.56789 comes back as about 1234.568, because Single
    ''' keeps roughly seven significant digits.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("Price", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property Price() As Single
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0
                End If
                ' Reading the order twice in one call is avoided; LastPrice is read once and
                ' converted in place.
                Return CSng(moOrder.LastPrice)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Same CSng narrowing as Price, but from moOrder.ExecutionPrice. It returns 0 when not
    ''' started.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("ExecutionPrice", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property ExecutionPrice() As Single
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0
                End If
                Return CSng(moOrder.ExecutionPrice)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Exposes the order's TimeLimit under the name PeriodsInForce. No conversion is written here,
    ''' so TimeLimit must already convert implicitly to Integer under Option Strict.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("PeriodsInForce", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property PeriodsInForce() As Integer
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0
                End If
                Return moOrder.TimeLimit
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' moOrder.LimitPrice narrowed with CSng. A not-started call and a zero limit both give 0.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("LimitPrice", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property LimitPrice() As Single
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0
                End If
                Return CSng(moOrder.LimitPrice)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' moOrder.StopPrice narrowed with CSng, in the same way as LimitPrice.
    ''' </summary>
    <COTLanguageFunctions(), CProperty("StopPrice", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE)> Public ReadOnly Property StopPrice() As Single
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0
                End If
                Return CSng(moOrder.StopPrice)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' moOrder.Commission narrowed with CSng. It is not part of the _Dump output.
    ''' </summary>
    <CProperty("Commission", "", _CATEGORY, "", "", "", CProperty.enuLongsShorts.ltProperty_Short, _NAMESPACE), COTLanguageFunctions()> Public ReadOnly Property Commission() As Single
        Get
            Dim sNativeExceptionInfo As String = String.Empty
            Try
                If Not OTStarted() Then
                    _LogActionOP(TL("Cannot use OrderObject, without starting OT!. Call StartOT() first!"), _CMisc.enuLogImportance.enuCritical)
                    Return 0
                End If
                Return CSng(moOrder.Commission)
            Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Builds one line by calling 21 other properties in a fixed order, each repeating its own
    ''' OTStarted() check. When not started, one dump therefore logs 21 critical messages and the
    ''' line consists only of default values.
    ''' </summary>
    <CLSCompliant(False)> Public Function _Dump() As String
        Dim sNativeExceptionInfo As String = String.Empty
        Try

            ' & converts each value using the current culture, so dates and Single values print in
            ' the local format and Booleans print as True or False. A Nothing string from a failed
            ' getter adds nothing. The two labels list their flags in the same order as the calls
            ' after them, and the line ends with a trailing comma and space.
            Return Symbol & ", " & Country & ", " & Exchange & ", " & Shares & ", " & OrderDate & ", " & ExecutionDate & ", " & IsBuyOrder() & _
                ", " & IsSellOrder() & ", " & Price & ", " & StopPrice & ", " & PeriodsInForce & ", TIF (G, D, D+, I): " & IsGTCTIF() & ", " & IsDayTIF() & _
                ", " & IsDayPlusTIF() & ", " & IsIOCTIF() & ", OrderType(M, MO, L, LO, SM, SL): " & IsMarketOrder() & ", " & IsMarketOnOpenOrder() & ", " & _
                IsLimitOrder() & ", " & IsLimitOnOpenOrder() & ", " & IsStopMarketOrder() & ", " & IsStopLimitOrder() & ", "
        Catch ex As Exception When DrasaDex.modOTError.FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeExceptionInfo)
            ' The properties catch the native failures their own filters accept, so this filter
            ' sees exceptions raised while building the string, plus any that a property's filter
            ' rejected. On a handled exception the function ends without a Return and yields
            ' Nothing.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeExceptionInfo, False)
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Keeps the reference as given, with no Nothing check. The OTStarted() guard in the getters
    ''' does not test moOrder, so a Nothing order surfaces as a null-reference exception on the
    ''' first guarded read after starting.
    ''' </summary>
    Public Sub New(ByVal oOrder As IOrder)
        moOrder = oOrder
    End Sub

End Class
