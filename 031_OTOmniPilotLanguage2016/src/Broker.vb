' Exposes brokerage-account and trading operations to scripts as shared members of Broker, and
' every one of them forwards to callbacks the host hands over once through _InitializeBrokerage
' and clears again through _TerminateBrokerage. Most script-facing members first check
' OTStarted(), goUserControl and their own stored delegate. If any is missing they log a critical
' message and return an empty or zero result; otherwise they run the delegate through
' goUserControl.Invoke. Position, order and tradeplan queries wrap the interface arrays the host
' returns in PositionObject, OrderObject and TradeplanObject collections, while Buy, Sell and
' CloseTradeplan send upper-cased symbols to the host. Every member catches only exceptions that
' FilterNativeException accepts, logs them and then returns the default value of its type.
Option Strict On

Imports DrasaDex.modOTError
Imports DrasaDex.modLocalize
Imports DrasaDex.ITradePlan.TypeTradePlanState
Imports DrasaDex.enuSymbolType
Imports DrasaDex.enuPeriodicity
Imports System.Windows.Forms
Imports enuOrderAction = DrasaDex.IOrder.enuOrderAction
Imports DrasaDex._CMisc
Imports OTUtility2016
Imports OTUtility2016.modAppUtils
Imports OTBrokerageEngine2016
Imports DrasaDex
Imports Editor
''' <summary>
''' Class Broker together with class Position provides access to everything that is related to managing the brokerage account and trading.
''' In OmniPilot, Broker console object is a global object that serves the function of a global Broker class->
''' </summary>

Public Class Broker
    ''' <summary>
    ''' Each delegate type matches one host callback: the host supplies instances in
    ''' _InitializeBrokerage and the members below hand them to goUserControl.Invoke with boxed
    ''' arguments, so a changed signature here also changes what every Invoke call must pass.
    ''' </summary>
    <CLSCompliant(False)>
    Public Delegate Function _DelegateBrokerName() As String
    <CLSCompliant(False)>
    Public Delegate Function _DelegateAccountName() As String
    <CLSCompliant(False)>
    Public Delegate Function _DelegateSetBroker(ByVal sBroker As String, ByVal sAccount As String) As Boolean
    <CLSCompliant(False)>
    Public Delegate Sub _DelegateDisplayBroker()
    <CLSCompliant(False)>
    Public Delegate Function _DelegateResetAccount(ByVal sAccount As String) As Boolean
    <CLSCompliant(False)>
    Public Delegate Function _DelegateAccounts() As String()
    <CLSCompliant(False)>
    Public Delegate Function _DelegateAddAccount(ByVal sAccount As String, ByVal dCash As Double, ByVal tCommissions As ICommissions, ByVal dMargin As Double, ByVal bDefaultAccount As Boolean) As Boolean
    <CLSCompliant(False)>
    Public Delegate Function _DelegateDeleteAccount(ByVal sAccount As String) As Boolean
    <CLSCompliant(False)>
    Public Delegate Function _DelegateLogin(ByVal sUserName As String, ByVal sPassword As String, ByVal sAccount As String) As Boolean
    <CLSCompliant(False)>
    Public Delegate Function _DelegateLogOff() As Boolean
    <CLSCompliant(False)>
    Public Delegate Function _DelegateCloseTradeplan(ByVal sSymbol As String) As Boolean
    ''' <summary>
    ''' The Buy and Sell overloads without a share count pass True for bTradeplanSpecifiesQuantity
    ''' with fQuantity 0, and the overloads with a share count pass False with that count.
    ''' </summary>
    <CLSCompliant(False)>
    Public Delegate Function _DelegateExecuteTradePlan(ByVal sTradePlan As String, ByVal nOrderAction As enuOrderAction, ByVal sSymbol As String, ByVal sCountry As String, ByVal bTradeplanSpecifiesQuantity As Boolean, ByVal fQuantity As Single) As Boolean
    <CLSCompliant(False)>
    Public Delegate Function _DelegateTradeplanState(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As ITradePlan.TypeTradePlanState
    <CLSCompliant(False)>
    Public Delegate Function _DelegateOpenPositions() As IPositionManager()
    <CLSCompliant(False)>
    Public Delegate Function _DelegateOrders() As IOrder()
    <CLSCompliant(False)>
    Public Delegate Function _DelegateActiveTradeplans() As ITradePlan()
    <CLSCompliant(False)>
    Public Delegate Function _DelegateBuyingPower() As Double
    <CLSCompliant(False)>
    Public Delegate Function _DelegateTheoreticalBuyingPower() As Double
    <CLSCompliant(False)>
    Public Delegate Function _DelegateMargin() As Double
    <CLSCompliant(False)>
    Public Delegate Function _DelegateEquity() As Double
    <CLSCompliant(False)>
    Public Delegate Function _DelegateCash() As Double
    <CLSCompliant(False)>
    Public Delegate Function _DelegateCancelOrders(ByVal sSymbol As String) As Boolean

    ''' <summary>
    ''' ELITE_BROKER and TRANSCEND are not read from the brokerage database; ConnectionNames appends
    ''' both to the stored names on every call.
    ''' </summary>
    Friend Const ELITE_BROKER As String = "Elite Broker"
    Friend Const TRANSCEND As String = "GXTrader"
    <CLSCompliant(False)>
    Public Const _CATEGORY As String = "Broker"
    Friend Const _NAMESPACE As String = "Broker"
    ''' <summary>
    ''' Appended directly to AppPath() in ConnectionNames, which is why it begins with a backslash;
    ''' the database is located relative to the application folder.
    ''' </summary>
    Private Const BROKERDBPATH As String = "\Brokerage\Brokerage.otd"
    ''' <summary>
    ''' Shared slots filled by _InitializeBrokerage and read by every call; the script-facing
    ''' members refuse to run while their slot is Nothing, which covers calls made before
    ''' initialization or after a slot has been cleared.
    ''' </summary>
    Private Shared mdelAccounts As _DelegateAccounts
    Private Shared mdelBrokerName As _DelegateBrokerName
    Private Shared mdelAccountName As _DelegateAccountName
    Private Shared mdelSetBroker As _DelegateSetBroker
    Private Shared mdelDisplayBroker As _DelegateDisplayBroker
    Private Shared mdelResetAccount As _DelegateResetAccount
    Private Shared mdelAddAccount As _DelegateAddAccount
    Private Shared mdelDeleteAccount As _DelegateDeleteAccount
    Private Shared mdelExecuteTradePlan As _DelegateExecuteTradePlan
    Private Shared mdelTradeplanState As _DelegateTradeplanState
    Private Shared mdelActiveTradeplans As _DelegateActiveTradeplans
    Private Shared mdelOpenPositions As _DelegateOpenPositions
    Private Shared mdelOrders As _DelegateOrders
    Private Shared mdelCloseTradeplan As _DelegateCloseTradeplan
    Private Shared mdelTheoreticalBuyingPower As _DelegateTheoreticalBuyingPower
    Private Shared mdelBuyingPower As _DelegateBuyingPower
    Private Shared mdelMargin As _DelegateMargin
    Private Shared mdelEquity As _DelegateEquity
    Private Shared mdelCash As _DelegateCash

    ''' <summary>
    ''' This stores the host callbacks for later use. Calling it again replaces every stored
    ''' delegate. delCloseTradeplan becomes the tradeplan-closing callback used by all
    ''' CloseTradeplan overloads and by CloseAllTradeplans.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Sub _InitializeBrokerage(ByVal delBrokerName As _DelegateBrokerName, ByVal delAccountName As _DelegateAccountName, ByVal delSetBroker As _DelegateSetBroker, ByVal delResetAccount As _DelegateResetAccount, ByVal delDisplayBroker As _DelegateDisplayBroker, ByVal delAccounts As _DelegateAccounts, ByVal delAddAccount As _DelegateAddAccount, ByVal delDeleteAccount As _DelegateDeleteAccount, ByVal delExecuteTradePlan As _DelegateExecuteTradePlan, ByVal delTradeplanState As _DelegateTradeplanState, ByVal delOpenPositions As _DelegateOpenPositions, ByVal delOrders As _DelegateOrders, ByVal delActiveTradeplans As _DelegateActiveTradeplans, ByVal delMargin As _DelegateMargin, ByVal delTheoreticalBuyingPower As _DelegateTheoreticalBuyingPower, ByVal delBuyingPower As _DelegateBuyingPower, ByVal delEquity As _DelegateEquity, ByVal delCash As _DelegateCash, ByVal delCloseTradeplan As _DelegateCloseTradeplan)
        ' Passed to FilterNativeException inside the Catch filter and then appended to the logged
        ' stack trace under the native-exception heading.
        Dim sNativeStack As String = String.Empty

        Try

            '----- get the values passed in (from OTClient.dll)
            'remember them in our class level variables
            mdelBrokerName = delBrokerName
            mdelAccountName = delAccountName
            mdelAccounts = delAccounts
            mdelSetBroker = delSetBroker
            mdelDisplayBroker = delDisplayBroker
            mdelResetAccount = delResetAccount
            mdelAddAccount = delAddAccount
            mdelDeleteAccount = delDeleteAccount
            mdelExecuteTradePlan = delExecuteTradePlan
            mdelTradeplanState = delTradeplanState
            mdelActiveTradeplans = delActiveTradeplans
            mdelOpenPositions = delOpenPositions
            mdelOrders = delOrders
            mdelTheoreticalBuyingPower = delTheoreticalBuyingPower
            mdelBuyingPower = delBuyingPower
            mdelMargin = delMargin
            mdelEquity = delEquity
            mdelCash = delCash
            ' CloseAllTradeplans drives this same callback by sending Nothing as the symbol, so
            ' the callback has to accept Nothing as well as a real symbol.
            mdelCloseTradeplan = delCloseTradeplan

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' Err.Number and Err.Description come from the VB Err object, which a Catch block
            ' fills from the caught exception, so they describe the same failure as ex.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the callbacks listed below back to Nothing, after which any member whose slot was
    ''' cleared takes its not-started path and returns its empty result until _InitializeBrokerage
    ''' runs again.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Sub _TerminateBrokerage()
        Dim sNativeStack As String = String.Empty

        Try

            'clear references
            mdelBrokerName = Nothing
            mdelAccountName = Nothing
            mdelSetBroker = Nothing
            mdelDisplayBroker = Nothing
            mdelResetAccount = Nothing
            mdelAddAccount = Nothing
            mdelDeleteAccount = Nothing
            mdelExecuteTradePlan = Nothing
            mdelTradeplanState = Nothing
            mdelActiveTradeplans = Nothing
            mdelOpenPositions = Nothing
            mdelOrders = Nothing
            mdelTheoreticalBuyingPower = Nothing
            mdelBuyingPower = Nothing
            mdelEquity = Nothing
            mdelCash = Nothing
            mdelCloseTradeplan = Nothing

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Sub
    ''' <summary>
    ''' Builds the list from the brokerage database plus the two built-in names and returns it
    ''' sorted; it needs neither a started OT nor the host callbacks.
    ''' </summary>
    <CProperty("ConnectionNames", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared Function ConnectionNames() As String()
        Dim sNativeStack As String = String.Empty

        Try

            'connectionnames will return an array of known brokerage connection names.

            'get a local reference to the brokerage database.
            Dim sDB As String = AppPath() & BROKERDBPATH
            ' A new CBrokerSettings is opened on each call and disposed in the inner Finally, so
            ' the database is released even when GetNames throws.
            Dim tBSet As New CBrokerSettings(sDB)

            'get all the names
            Dim sNames() As String
            Dim nCount As Integer
            Try
                ' GetNames fills sNames and returns how many names it found; the code below uses
                ' that count as the next free index.
                nCount = tBSet.GetNames(sNames)
            Finally
                'release the db reference
                tBSet.Dispose()
            End Try

            'add elite broker to the names array
            ReDim Preserve sNames(nCount)
            ' With 3 stored names at indexes 0 to 2, ReDim Preserve sNames(3) grows the array to 4
            ' slots and keeps the old values, ELITE_BROKER goes into index 3, and nCount becomes
            ' 4.
            sNames(nCount) = ELITE_BROKER
            nCount = nCount + 1

            ' The same step again: sNames(4) receives TRANSCEND, giving 5 names in the example
            ' above. ReDim Preserve also works while sNames is still Nothing, producing a fresh
            ' array with the new upper bound.
            ReDim Preserve sNames(nCount)
            sNames(nCount) = TRANSCEND
            nCount = nCount + 1

            ' Array.Sort orders the combined list with the default string comparer, so the two
            ' built-in names end up wherever they sort rather than at the end.
            Array.Sort(sNames)

            Return sNames

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            ' After a caught exception the function falls off its end and returns Nothing, not an
            ' empty array.
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
   <CProperty("SetBroker", "", "Broker", "BrokerName, Account")>
    Public Shared Function SetBroker(ByVal sBroker As String, ByVal sAccount As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            'maintain default broker name and account name so we can
            'reset to these using resetaccount() when, ie. a strategy is stopped
            'that issues trades in another account

            If Not OTStarted() Or goUserControl Is Nothing Or mdelSetBroker Is Nothing Then
                ' Reached when OT is not started, goUserControl is Nothing or the host has not
                ' supplied this callback; Or does not short-circuit, so all three tests are
                ' evaluated before the branch is taken.
                _LogActionOP(TL("Cannot switch broker, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            ' A Nothing broker name is sent as an empty string; sAccount is passed on exactly as
            ' given.
            If sBroker Is Nothing Then sBroker = ""

            ' Invoke takes the delegate and its arguments as Object values and returns Object, so
            ' the Boolean outcome is recovered with CBool.
            Dim bResult As Boolean = CBool(goUserControl.Invoke(mdelSetBroker, sBroker, sAccount))

            If bResult Then
                ' Name and Account are read after the switch, each through its own Invoke, so the
                ' message shows the broker and account now in use.
                _LogActionOP(TL("Using Broker: %1    Account: %2", Name, Account), enuLogImportance.enuInformation)
            Else
                _LogActionOP(TL("SetBroker(%1, %2) failed!!  Continuing to use Broker: %3    Account: %4", sBroker, sAccount, Name, Account), enuLogImportance.enuCritical)
            End If

            Return bResult

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
    <CProperty("SetBroker", "", "Broker", "BrokerName")>
    Public Shared Function SetBroker(ByVal sBroker As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            'maintain default broker name and account name so we can
            'reset to these using resetaccount() when, ie. a strategy is stopped
            'that issues trades in another account

            If Not OTStarted() Or goUserControl Is Nothing Or mdelSetBroker Is Nothing Then
                _LogActionOP(TL("Cannot switch broker, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If sBroker Is Nothing Then sBroker = ""


            ' Nothing goes to the callback's sAccount parameter; the failure message omits the
            ' account for that reason.
            Dim bResult As Boolean = CBool(goUserControl.Invoke(mdelSetBroker, sBroker, Nothing))

            If bResult Then
                _LogActionOP(TL("Using Broker: %1    Account: %2", Name, Account), enuLogImportance.enuInformation)
            Else
                _LogActionOP(TL("SetBroker(%1) failed!!  Continuing to use Broker: %2    Account: %3", sBroker, Name, Account), enuLogImportance.enuCritical)
            End If

            Return bResult

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("Name", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared ReadOnly Property Name() As String
        Get
            Dim sNativeStack As String = String.Empty

            Try

                If Not OTStarted() Or goUserControl Is Nothing Or mdelBrokerName Is Nothing Then
                    _LogActionOP(TL("Cannot get default broker name, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                    Return ""
                End If

                ' CStr converts the Object returned by Invoke; if the host returns Nothing, the
                ' property returns Nothing.
                Return CStr(goUserControl.Invoke(mdelBrokerName))


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <CProperty("Account", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared ReadOnly Property Account() As String
        Get
            Dim sNativeStack As String = String.Empty

            Try

                If Not OTStarted() Or goUserControl Is Nothing Or mdelAccountName Is Nothing Then
                    _LogActionOP(TL("Cannot get default account name, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                    Return ""
                End If

                Return CStr(goUserControl.Invoke(mdelAccountName))


            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    ''' <summary>
    ''' AddAccount adds a new account to the paper broker.
    ''' </summary>
    ''' <param name="sAccount">The name of the new account.</param>
    ''' <param name="dCash">The initial cash value of the new account.</param>
    ''' <returns></returns>
    <COTLanguageFunctions()>
   <CProperty("AddAccount", "", "Broker", "Account, Cash")>
    Public Shared Function AddAccount(ByVal sAccount As String, ByVal dCash As Double) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            Return AddAccount(sAccount, dCash, 0.01, True, 50)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    ''' <summary>
    ''' AddAccount adds a new account to the paper broker.
    ''' </summary>
    ''' <param name="sAccount">The name of the new account.</param>
    ''' <param name="dCash">The initial cash value of the new account.</param>
    ''' <param name="dCommission">The initial commission amount.</param>
    ''' <param name="dMarginPercent">The initial margin percent.</param>
    ''' <returns></returns>
    <COTLanguageFunctions()>
    <CProperty("AddAccount", "", "Broker", "Account, Cash, EntryCommission, ExitCommission, Slippage, CommissionCalculatMethodIsNet, MarginPercent")>
    Public Shared Function AddAccount(ByVal sAccount As String, ByVal dCash As Double, ByVal dCommission As Double, ByVal bCommissionMethodNet As Boolean, ByVal dMarginPercent As Double) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelAddAccount Is Nothing Then
                _LogActionOP(TL("Cannot call AddAccount, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            ' Name is compared case-insensitively, so PAPER or Paper-labmode also pass; each read
            ' of Name makes its own Invoke, up to two here.
            If StrComp(Name, "paper", vbTextCompare) <> 0 AndAlso StrComp(Name, "paper-LabMode", vbTextCompare) <> 0 Then
                _LogActionOP(TL("AddAccount is only valid for the paper broker."), enuLogImportance.enuCritical)
                Return False
            End If

            ' Zero and negative margins are refused before any commissions object is built; an
            ' accepted value is later divided by 100.
            If dMarginPercent <= 0 Then
                _LogActionOP(TL("AddAccount: Margin Percent needs to be a positive number."), enuLogImportance.enuCritical)
                Return False
            End If

            If sAccount Is Nothing Then sAccount = ""

            Dim newCommissions As ICommissions

            ' A fresh CCommissions is built on every call, with a single calculation method and a
            ' single amount applied across all instrument types.
            newCommissions = New CCommissions

            With newCommissions
                'Setup defaults alike Elite broker (as of 10/20/2014)
                If bCommissionMethodNet Then
                    ' True selects the net method and False the percent method; funds, futures,
                    ' incremental and maximum commission types copy this choice in the lines
                    ' below.
                    .CommissionTypeStocks = enuCalculationMethod.enuCalculationMethodNet
                Else
                    .CommissionTypeStocks = enuCalculationMethod.enuCalculationMethodPercent
                End If
                .CommissionTypeFunds = .CommissionTypeStocks
                .CommissionTypeFutures = .CommissionTypeStocks

                .IncrementalCommissionType = .CommissionTypeStocks
                .MaxCommissionType = .CommissionTypeStocks

                ' The same dCommission is used for stocks, funds, futures and options per trade,
                ' so the short overload sets 0.01 for each of them.
                .CommissionStocks = dCommission
                .CommissionFunds = dCommission
                .CommissionFutures = dCommission

                .CommissionOptionsPerTrade = dCommission
                ' Stock and futures commissions are referenced per share or contract.
                .CommissionReferenceStocks = enuCommissionReference.enuShareContract
                .CommissionReferenceFutures = enuCommissionReference.enuShareContract

                ' Incremental, maximum and minimum commissions are all disabled with zero amounts,
                ' which leaves the per-instrument amount as the only commission value set.
                .IncrementalCommissionEnabled = False
                .MaxCommissionEnabled = False
                .MinCommissionEnabled = False
                .IncrementalCommission = 0.0
                .IncrementalCommissionLimit = 0
                .MaxCommission = 0.0
                .MinCommission = 0.0
                'Default account is always True
            End With

            ' The margin goes from percent to fraction, so 50 becomes 0.5; the final True is
            ' passed to the callback's bDefaultAccount parameter.
            Dim bResult As Boolean = CBool(goUserControl.Invoke(mdelAddAccount, sAccount, dCash, newCommissions, dMarginPercent / 100.0, True))

            If bResult Then
                ' Name and Account are read after the callback, so on success the log shows the
                ' broker and account the host switched to.
                _LogActionOP(TL("AddAccount(%1, %2) succeeded. Now using Broker: %3    Account: %4", sAccount, dCash.ToString, Name, Account), enuLogImportance.enuInformation)
            Else
                _LogActionOP(TL("AddAccount(%1, %2) failed!!  Continuing to use Broker: %3    Account: %4", sAccount, dCash.ToString, Name, Account), enuLogImportance.enuCritical)
            End If

            Return bResult

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    ''' <summary>
    ''' DeleteAccount deletes an existing account from the paper broker.
    ''' </summary>
    ''' <param name="sAccount">The name of the new account.</param>
    ''' <returns></returns>
    <COTLanguageFunctions()>
   <CProperty("DeleteAccount", "", "Broker", "Account")>
    Public Shared Function DeleteAccount(ByVal sAccount As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelDeleteAccount Is Nothing Then
                _LogActionOP(TL("Cannot call DeleteAccount, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If StrComp(Name, "paper", vbTextCompare) <> 0 AndAlso StrComp(Name, "paper-LabMode", vbTextCompare) <> 0 Then
                _LogActionOP(TL("DeleteAccount is only valid for the paper broker."), enuLogImportance.enuCritical)
                Return False
            End If

            If sAccount Is Nothing Then sAccount = ""

            Dim bResult As Boolean = CBool(goUserControl.Invoke(mdelDeleteAccount, sAccount))

            If bResult Then
                _LogActionOP(TL("DeleteAccount(%1) succeeded. Now using Broker: %2    Account: %3", sAccount, Name, Account), enuLogImportance.enuInformation)
            Else
                _LogActionOP(TL("DeleteAccount(%1) failed!!  Continuing to use Broker: %2    Account: %3", sAccount, Name, Account), enuLogImportance.enuCritical)
            End If

            Return bResult

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("ResetAccount", "", "Broker", "Account")>
    <COTLanguageFunctions()>
    Public Shared Function ResetAccount(ByVal sAccount As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelResetAccount Is Nothing Then
                _LogActionOP(TL("Cannot reset account, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If StrComp(Name, "paper", vbTextCompare) <> 0 AndAlso StrComp(Name, "paper-LabMode", vbTextCompare) <> 0 Then
                _LogActionOP(TL("ResetAccount is only valid for the paper broker."), enuLogImportance.enuCritical)
                Return False
            End If

            ' A Nothing account name is sent as an empty string, as in AddAccount and
            ' DeleteAccount.
            If sAccount Is Nothing Then sAccount = ""

            Return CBool(goUserControl.Invoke(mdelResetAccount, sAccount))

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("Margin", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared ReadOnly Property Margin() As Double
        Get
            Dim sNativeStack As String = String.Empty

            Try

                If Not OTStarted() Or goUserControl Is Nothing Or mdelMargin Is Nothing Then
                    _LogActionOP(TL("Cannot use broker properties, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                    Return 0.0
                End If


                ' CDbl converts the boxed value that Invoke returns; the same conversion is used
                ' by the buying-power, equity and cash properties below.
                Return CDbl(goUserControl.Invoke(mdelMargin))

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <CProperty("TheoreticalBuyingPower", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared ReadOnly Property TheoreticalBuyingPower() As Double
        Get
            Dim sNativeStack As String = String.Empty

            Try

                If Not OTStarted() Or goUserControl Is Nothing Or mdelTheoreticalBuyingPower Is Nothing Then
                    _LogActionOP(TL("Cannot use broker properties, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                    Return 0.0
                End If


                Return CDbl(goUserControl.Invoke(mdelTheoreticalBuyingPower))

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <COTLanguageFunctions()>
    <CProperty("BuyingPower", "", "Broker")>
    Public Shared ReadOnly Property BuyingPower() As Double
        Get
            Dim sNativeStack As String = String.Empty

            Try

                If Not OTStarted() Or goUserControl Is Nothing Or mdelBuyingPower Is Nothing Then
                    _LogActionOP(TL("Cannot use broker properties, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                    Return 0.0
                End If


                Return CDbl(goUserControl.Invoke(mdelBuyingPower))

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <CProperty("Equity", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared ReadOnly Property Equity() As Double
        Get
            Dim sNativeStack As String = String.Empty

            Try

                If Not OTStarted() Or goUserControl Is Nothing Or mdelEquity Is Nothing Then
                    _LogActionOP(TL("Cannot use broker properties, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                    Return 0.0
                End If


                Return CDbl(goUserControl.Invoke(mdelEquity))

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <CProperty("Cash", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared ReadOnly Property Cash() As Double
        Get
            Dim sNativeStack As String = String.Empty

            Try

                If Not OTStarted() Or goUserControl Is Nothing Or mdelCash Is Nothing Then
                    _LogActionOP(TL("Cannot use broker properties, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                    Return 0.0
                End If


                Return CDbl(goUserControl.Invoke(mdelCash))

            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <COTLanguageFunctions()>
    <CProperty("LongsInvested", "", "Broker")>
    Public Shared ReadOnly Property LongsInvested() As Double
        Get
            Dim sNativeStack As String = String.Empty

            Try
                Dim pm As PositionObject
                Dim dValue As Double

                ' Every read of this property fetches the positions from the host again through
                ' LongPositions, so the sum reflects the latest LastPrice values.
                For Each pm In LongPositions()
                    dValue += (pm.Shares * pm.LastPrice)
                Next
                Return (dValue)
            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <COTLanguageFunctions()>
       <CProperty("ShortsInvested", "", "Broker")>
    Public Shared ReadOnly Property ShortsInvested() As Double
        Get
            Dim sNativeStack As String = String.Empty

            Try
                Dim pm As PositionObject
                Dim dValue As Double

                For Each pm In ShortPositions()
                    dValue += (pm.Shares * pm.LastPrice)
                Next
                Return (dValue)
            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
            End Try
        End Get
    End Property
    <CProperty("DisplayUI", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared Sub DisplayUI()
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelDisplayBroker Is Nothing Then
                _LogActionOP(TL("Cannot DisplayUI, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Exit Sub
            End If


            goUserControl.Invoke(mdelDisplayBroker)

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Sub

    <COTLanguageFunctions()>
   <CProperty("Tradeplans", "", "Broker")>
    Public Shared Function Tradeplans() As TradeplansCollection
        Dim sNativeStack As String = String.Empty

        Try
            Dim tAry() As ITradePlan
            Dim pm As PositionObject
            Dim tPC As PositionsCollection
            Dim tpo As TradeplanObject
            Dim nIndex As Integer
            Dim tTradeplans As New TradeplansCollection

            If Not OTStarted() Or goUserControl Is Nothing Or mdelActiveTradeplans Is Nothing Then
                _LogActionOP(TL("Cannot get position information, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                ' An empty collection, not Nothing, is returned on the not-started path, so a
                ' caller can iterate the result without a Nothing check.
                Return tTradeplans
            End If

            'get the array of active tradeplans
            tAry = CType(goUserControl.Invoke(mdelActiveTradeplans), ITradePlan())

            'get the collection of active positions
            tPC = Positions()

            'convert each element into a tradeplan object and add it to the collection
            If Not tAry Is Nothing Then
                ' Positions() is fetched once before this loop, so every tradeplan is matched
                ' against the same snapshot; Nothing entries and completed plans are skipped.
                For nIndex = 0 To tAry.Length - 1
                    If tAry(nIndex) IsNot Nothing Then
                        'Only active tradeplans
                        If Not tAry(nIndex).Completed Then
                            'OT-17891 Change pm from tradeplan to position
                            If tPC.Contains(tAry(nIndex).Symbol, tAry(nIndex).Country) Then
                                ' The lookup uses both symbol and country; two active plans on the
                                ' same symbol and country both get what GetPositionObject returns
                                ' for that key.
                                pm = tPC.GetPositionObject(tAry(nIndex).Symbol, tAry(nIndex).Country)
                            Else
                                ' With no open position the plan still receives a PositionObject,
                                ' built on Nothing, instead of a Nothing reference.
                                pm = New PositionObject(Nothing)
                            End If
                            'END OT-17891 Change pm from tradeplan to position
                            tpo = New TradeplanObject(tAry(nIndex), pm)
                            tTradeplans.Add(tpo)
                        End If
                    End If
                Next
            End If

            Return tTradeplans

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
    <CProperty("Positions", "", "Broker")>
    Public Shared Function Positions() As PositionsCollection
        Dim sNativeStack As String = String.Empty

        Try

            Dim tAry() As IPositionManager
            Dim pm As PositionObject
            Dim nIndex As Integer
            Dim nPosition As Integer
            Dim tPositions As New PositionsCollection

            If Not OTStarted() Or goUserControl Is Nothing Or mdelOpenPositions Is Nothing Then
                _LogActionOP(TL("Cannot get position information, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                ' An empty collection is returned when OT is not started; Tradeplans and the
                ' invested-value properties rely on that.
                Return tPositions
            End If

            'get the array of positions
            tAry = CType(goUserControl.Invoke(mdelOpenPositions), IPositionManager())

            'convert each element into a position object and add it to the collection
            'Only in case of tAry() being <> Nothing !
            If Not tAry Is Nothing Then
                ' Nothing managers are skipped; every call asks the host for a new array, so the
                ' collection is a snapshot taken at the moment of the call.
                For nIndex = 0 To tAry.Length - 1
                    If tAry(nIndex) IsNot Nothing Then
                        For nPosition = 0 To tAry(nIndex).Positions.Count - 1
                            pm = New PositionObject(tAry(nIndex).Positions(nPosition))
                            If pm.IsLong OrElse pm.IsShort Then
                                tPositions.Add(pm)
                            End If
                        Next
                    End If
                Next
            End If

            Return tPositions


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("LongPositions", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared Function LongPositions() As PositionsCollection
        Dim sNativeStack As String = String.Empty

        Try

            Dim tAry() As IPositionManager
            Dim pm As PositionObject
            Dim nIndex As Integer
            Dim nPosition As Integer
            Dim tPositions As New PositionsCollection

            If Not OTStarted() Or goUserControl Is Nothing Or mdelOpenPositions Is Nothing Then
                _LogActionOP(TL("Cannot get position information, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return tPositions
            End If

            'get the array of positions
            tAry = CType(goUserControl.Invoke(mdelOpenPositions), IPositionManager())

            'convert each element into a position object and add it to the collection
            'Only in case of tAry() being <> Nothing !
            If Not tAry Is Nothing Then
                For nIndex = 0 To tAry.Length - 1
                    If tAry(nIndex) IsNot Nothing Then
                        For nPosition = 0 To tAry(nIndex).Positions.Count - 1
                            pm = New PositionObject(tAry(nIndex).Positions(nPosition))
                            ' An entry that is neither long nor short is wrapped but not added,
                            ' the same as in Positions().
                            If pm.IsLong Then
                                tPositions.Add(pm)
                            End If
                        Next
                    End If
                Next
            End If

            Return tPositions


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("ShortPositions", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared Function ShortPositions() As PositionsCollection
        Dim sNativeStack As String = String.Empty

        Try

            Dim tAry() As IPositionManager
            Dim pm As PositionObject
            Dim nIndex As Integer
            Dim nPosition As Integer
            Dim tPositions As New PositionsCollection

            If Not OTStarted() Or goUserControl Is Nothing Or mdelOpenPositions Is Nothing Then
                _LogActionOP(TL("Cannot get position information, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return tPositions
            End If

            'get the array of positions
            tAry = CType(goUserControl.Invoke(mdelOpenPositions), IPositionManager())

            'convert each element into a position object and add it to the collection
            If Not tAry Is Nothing Then
                For nIndex = 0 To tAry.Length - 1
                    If tAry(nIndex) IsNot Nothing Then
                        For nPosition = 0 To tAry(nIndex).Positions.Count - 1
                            pm = New PositionObject(tAry(nIndex).Positions(nPosition))
                            If pm.IsShort Then tPositions.Add(pm)
                        Next
                    End If
                Next
            End If

            Return tPositions


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("Orders", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared Function Orders() As OrdersCollection
        Dim sNativeStack As String = String.Empty

        Try

            Dim tAry() As IOrder
            Dim oOrder As OrderObject
            Dim nIndex As Integer
            Dim tOrders As New OrdersCollection

            If Not OTStarted() Or goUserControl Is Nothing Or mdelOrders Is Nothing Then
                _LogActionOP(TL("Cannot get order information, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return tOrders
            End If

            'get the array of orders
            tAry = CType(goUserControl.Invoke(mdelOrders), IOrder())

            'convert each element into an order object and add it to the collection
            If Not tAry Is Nothing Then
                For nIndex = 0 To tAry.Length - 1
                    If Not tAry(nIndex) Is Nothing Then
                        ' Contains is checked before Add, so the first order met for a symbol and
                        ' country wins; of two orders on the same symbol and country, only the
                        ' earlier one in the host's array appears.
                        If Not tOrders.Contains(tAry(nIndex).Symbol, tAry(nIndex).Country) Then
                            oOrder = New OrderObject(tAry(nIndex))
                            tOrders.Add(oOrder)
                        End If
                    End If
                Next
            End If

            Return tOrders


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
   <CProperty("Buy", "", "Broker", "Symbol, Country, TradePlan, Shares")>
    Public Shared Function Buy(ByVal sSymbol As String, ByVal sCountry As String, ByVal sTradePlan As String, ByVal nShares As Integer) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Buy, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            ' The profile check follows the started check, so a call made before StartOT logs only
            ' the started message.
            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Buy, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            ' Symbol and country are upper-cased before sending; False goes to
            ' bTradeplanSpecifiesQuantity along with nShares as the quantity.
            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuBuy, sSymbol.ToUpper, sCountry.ToUpper, False, nShares)) Then
                _LogActionOP(TL("Executing tradeplan %1 to buy %2 shares of %3 FAILED!", sTradePlan, nShares, sSymbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
    <CProperty("Buy", "", "Broker", "SymbolObject, TradePlan, Shares")>
    Public Shared Function Buy(ByVal oSymbol As SymbolObject, ByVal sTradePlan As String, ByVal nShares As Integer) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Buy, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Buy, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            If oSymbol Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Buy() with Nothing as SymbolObject!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuBuy, oSymbol.Symbol.ToUpper, oSymbol.Country.ToUpper, False, nShares)) Then
                _LogActionOP(TL("Executing tradeplan %1 to buy %2 shares of %3 FAILED!", sTradePlan, nShares, oSymbol.Symbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("Buy", "", "Broker", "Symbol, Country, TradePlan")>
    <COTLanguageFunctions()>
    Public Shared Function Buy(ByVal sSymbol As String, ByVal sCountry As String, ByVal sTradePlan As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Buy, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Buy, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuBuy, sSymbol.ToUpper, sCountry.ToUpper, True, 0)) Then
                _LogActionOP(TL("Executing tradeplan %1 to buy %2 FAILED!", sTradePlan, sSymbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("Buy", "", "Broker", "SymbolObject, TradePlan")>
    <COTLanguageFunctions()>
    Public Shared Function Buy(ByVal oSymbol As SymbolObject, ByVal sTradePlan As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Buy, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Buy, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            If oSymbol Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Buy with Nothing as SymbolObject!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuBuy, oSymbol.Symbol.ToUpper, oSymbol.Country.ToUpper, True, 0)) Then
                _LogActionOP(TL("Executing tradeplan %1 to buy %2 FAILED!", sTradePlan, oSymbol.Symbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
   <CProperty("Sell", "", "Broker", "Symbol, Country, TradePlan, Shares")>
    Public Shared Function Sell(ByVal sSymbol As String, ByVal sCountry As String, ByVal sTradePlan As String, ByVal nShares As Integer) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Sell, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Sell, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            ' Sell forwards enuSellShort as the order action. Apart from that, it matches the Buy
            ' overload with shares.
            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuSellShort, sSymbol.ToUpper, sCountry.ToUpper, False, nShares)) Then
                _LogActionOP(TL("Executing tradeplan %1 to sell %2 shares of %3 FAILED!", sTradePlan, nShares, sSymbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("Sell", "", "Broker", "SymbolObject, TradePlan, Shares")>
    <COTLanguageFunctions()>
    Public Shared Function Sell(ByVal oSymbol As SymbolObject, ByVal sTradePlan As String, ByVal nShares As Integer) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Sell, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Sell, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            If oSymbol Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Sell with Nothing as SymbolObject!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuSellShort, oSymbol.Symbol.ToUpper, oSymbol.Country.ToUpper, False, nShares)) Then
                _LogActionOP(TL("Executing tradeplan %1 to sell %2 shares of %3 FAILED!", sTradePlan, nShares, oSymbol.Symbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("Sell", "", "Broker", "Symbol, Country, TradePlan")>
    <COTLanguageFunctions()>
    Public Shared Function Sell(ByVal sSymbol As String, ByVal sCountry As String, ByVal sTradePlan As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Sell, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Sell, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuSellShort, sSymbol.ToUpper, sCountry.ToUpper, True, 0)) Then
                _LogActionOP(TL("Executing tradeplan %1 to sell %2 FAILED!", sTradePlan, sSymbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
    <CProperty("Sell", "", "Broker", "SymbolObject, TradePlan")>
    Public Shared Function Sell(ByVal oSymbol As SymbolObject, ByVal sTradePlan As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelExecuteTradePlan Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Sell, without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not ProfileIsOpen() Then
                _LogActionOP(TL("Cannot call Broker.Sell, without an open profile!"), enuLogImportance.enuCritical)
                Return False
            End If

            If oSymbol Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.Sell with Nothing as SymbolObject!"), enuLogImportance.enuCritical)
                Return False
            End If

            If Not CBool(goUserControl.Invoke(mdelExecuteTradePlan, sTradePlan, enuOrderAction.enuSellShort, oSymbol.Symbol.ToUpper, oSymbol.Country.ToUpper, True, 0)) Then
                _LogActionOP(TL("Executing tradeplan %1 to sell %2 FAILED!", sTradePlan, oSymbol.Symbol.ToUpper), enuLogImportance.enuCritical)
                Return False
            End If

            Return True


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
    <CProperty("CloseTradeplan", "", "Broker", "Symbol")>
    Public Shared Function CloseTradeplan(ByVal sSymbol As String) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelCloseTradeplan Is Nothing Then
                _LogActionOP(TL("Cannot call ClosePosition(), without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If sSymbol Is Nothing Then sSymbol = ""

            If sSymbol.Length > 0 Then
                ' Only the upper-cased symbol is sent; no country is part of this call, so this
                ' code selects the plan by symbol alone.
                Return CBool(goUserControl.Invoke(mdelCloseTradeplan, sSymbol.ToUpper))
            Else
                Return False
            End If


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("CloseTradeplan", "", "Broker", "Symbol")>
    <COTLanguageFunctions()>
    Public Shared Function CloseTradeplan(ByVal oSymbol As SymbolObject) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelCloseTradeplan Is Nothing Then
                _LogActionOP(TL("Cannot call ClosePosition(), without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            If oSymbol Is Nothing Then
                _LogActionOP(TL("Cannot call Broker.ClosePosition with Nothing as SymbolObject!"), enuLogImportance.enuCritical)
                Return False
            End If

            If oSymbol.Symbol.Length > 0 Then
                Return CBool(goUserControl.Invoke(mdelCloseTradeplan, oSymbol.Symbol.ToUpper))
            Else
                Return False
            End If


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <COTLanguageFunctions()>
    <CProperty("CloseTradeplan", "", "Broker", "Symbol")>
    Public Shared Function CloseTradeplan(ByVal oTradeplan As TradeplanObject) As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelCloseTradeplan Is Nothing Then
                _LogActionOP(TL("Cannot call CloseTradeplan(), without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            Return CBool(goUserControl.Invoke(mdelCloseTradeplan, oTradeplan.Symbol.ToUpper))


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
    <CProperty("CloseAllTradeplans", "", "Broker")>
    <COTLanguageFunctions()>
    Public Shared Function CloseAllTradeplans() As Boolean
        Dim sNativeStack As String = String.Empty

        Try

            If Not OTStarted() Or goUserControl Is Nothing Or mdelCloseTradeplan Is Nothing Then
                _LogActionOP(TL("Cannot call CloseAllTradeplans(), without starting OT!. Call StartOT() first!"), enuLogImportance.enuCritical)
                Return False
            End If

            ' The argument array is built explicitly with one Nothing element; passing Nothing
            ' straight to Invoke's ParamArray would hand over a Nothing array instead of a single
            ' Nothing argument.
            Return CBool(goUserControl.Invoke(mdelCloseTradeplan, New Object() {Nothing}))


        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function

    ''' <summary>
    ''' Calls the stored delegate directly on the calling thread rather than through
    ''' goUserControl.Invoke, and makes none of the started or Nothing checks the script-facing
    ''' members make.
    ''' </summary>
    <CLSCompliant(False)>
    Public Shared Function _TradeplanState(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As ITradePlan.TypeTradePlanState
        Dim sNativeStack As String = String.Empty

        Try
            ' The six arguments pass through unchanged; after a caught exception the function
            ' returns the default TypeTradePlanState value.
            Return (mdelTradeplanState.Invoke(sSymbol, sCountry, sExchange, nSymbolType, nPeriodicity, nCompression))

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sNativeStack)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbNewLine & vbNewLine & "NATIVE EXCEPTION INFO/STACK:" & vbNewLine & sNativeStack)
        End Try
    End Function
End Class
