' Defines a trading account: its identity and type, buying-power, cash, equity and position-value
' figures, a ledger of dated deposit, withdrawal and fee entries, commission settings, and return
' and drawdown statistics. Ledger entries change through AddTransaction, EditTransaction,
' DeleteTransaction and ClearTransactions, and are read back through NumTransactions, the default
' Transaction indexer or the Transactions array. Whole accounts move through Clone, CopyProperties
' and the ToBinary/FromBinary pair. Because it inherits IComparable, a list of accounts can be
' sorted.
Option Explicit On

Imports System.IO

''' <summary>
''' Represents an account in OptionTrader
''' </summary>
<System.Runtime.InteropServices.Guid("86C272AC-47E7-477B-8F21-9BFE91E5EAF2")> _
Public Interface IAccount
    Inherits IComparable

#Region "Enumerators"
    ''' <summary>
    ''' One ledger entry. Because it is a Structure, a value read from the Transaction indexer is a
    ''' copy, so any change must go through EditTransaction to reach the account.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("8D9FE8E3-F7E7-4F89-BEEF-0B6FE763560D")> _
    Structure TypeAccountTransaction
        Dim dTransDate As DateTime
        Dim nTransType As enuTransactionType
        Dim dAmount As Double
        <System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.BStr)> _
        Dim sMemo As String
    End Structure

    ''' <summary>
    ''' Numbering starts at 1, so a zero-initialised TypeAccountTransaction holds nTransType 0,
    ''' which matches no member.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("DB562AA8-4B95-43C3-B27A-0C69C3493A22")> _
    Enum enuTransactionType
        enuDeposit = 1
        enuWithdrawal = 2
        enuFee = 3
    End Enum

    ''' <summary>
    ''' Also starts at 1, so a default AccountType value of 0 names none of these members.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("5DB53C76-52EF-40F3-B332-F8B80142302B")> _
    Enum enuAccountType
        enuCash = 1
        enuMargin = 2
        enuGame = 3
        enuMoneyMarket = 4 ' 039 CTesting's test account
    End Enum

    ''' <summary>
    ''' Starts at 1 as well, so 0 is never a named tax type.
    ''' </summary>
    <System.Runtime.InteropServices.Guid("1916D7DE-5884-4630-AC17-AD66BD033706")> _
    Enum enuTaxType
        enuTaxable = 1
        enuTaxDeferred = 2
        enuPaper = 3
    End Enum

#End Region

    ''' <summary>
    ''' Clone returns a new IAccount, while CopyProperties overwrites an existing one from
    ''' oAccountSource, which keeps any references to that account valid.
    ''' </summary>
    Function Clone() As IAccount
    Sub CopyProperties(oAccountSource As IAccount)
    ''' <summary>
    ''' BinaryWriter and BinaryReader write and read raw values with no field markers. FromBinary
    ''' must therefore read exactly what ToBinary wrote, in the same order and types. A change to
    ''' one needs the same change to the other, or every later field is misread.
    ''' </summary>
    Sub ToBinary(oWriter As BinaryWriter)
    Sub FromBinary(oReader As BinaryReader)
    Sub AddTransaction(dTransDate As DateTime, nTransType As IAccount.enuTransactionType, dAmount As Double, sMemo As String)
    Sub EditTransaction(nTransactionNumber As Integer, dTransDate As DateTime, nTransType As IAccount.enuTransactionType, dAmount As Double, sMemo As String)
    Sub DeleteTransaction(nTransactionNumber As Integer)
    Sub ClearTransactions()

    Property AccountName() As String
    Property AccountNumber() As String
    Property AccountType() As enuAccountType
    Property DefaultAccount() As Boolean
    Property Bank() As String
    Property Branch() As String
    Property DayTradingBuyingPower() As Double
    Property DayTradingBuyingPowerSOD() As Double
    Property StockBuyingPower() As Double
    Property StockBuyingPowerSOD() As Double
    Property OptionBuyingPower() As Double
    Property OptionBuyingPowerSOD() As Double
    Property Credit() As Double
    Property CurrentBP() As Double
    Property CurrentCash() As Double
    Property CurrentEquity() As Double
    Property UnsettledFunds() As Double
    Property FundsForWithdrawal() As Double
    Property LongPositionsValue() As Double
    Property ShortPositionsValue() As Double
    Property LongStocksPositionsValue() As Double
    Property LongOptionsPositionsValue() As Double
    Property ShortOptionsPositionsValue() As Double
    Property ShortStocksPositionsValue() As Double
    Property TotalPositionsValue() As Double
    Property CurrentExcess() As Double
    Property CustomerInfo() As String
    Property ExchangeRate() As Double
    Property Loaded() As Boolean
    Property RealizedPL() As Double
    Property UnrealizedPL() As Double
    Property RequireNotificationConfirmation() As Boolean
    Property Margin() As Double
    Property MarginBalance() As Double
    Property MorningBP() As Double
    Property MorningCash() As Double
    Property MorningEquity() As Double
    Property MorningExcess() As Double
    Property MorningOvernightBP() As Double
    Property OpeningBalance() As Double
    Property QuantityToday() As Single
    Property TaxType() As enuTaxType
    Property TradesToday() As Integer
    Property PermedForEquities() As Boolean
    Property PermedForFutures() As Boolean
    Property PermedForForex() As Boolean
    Property PermedForOptions() As Boolean
    Property Commissions() As ICommissions
    ReadOnly Property NumTransactions() As Integer
    ''' <summary>
    ''' As the Default property, account(n) is shorthand for account.Transaction(n), and
    ''' NumTransactions gives how many entries there are to index.
    ''' </summary>
    Default ReadOnly Property Transaction(ByVal nIndex As Integer) As TypeAccountTransaction
    ReadOnly Property Transactions() As TypeAccountTransaction()

    Property EquityDates() As DateTime()
    Property EquityValues() As Double()
    Property StartingBalance() As Double
    Property EndingBalance() As Double
    Property NetProfit() As Double
    Property PercentReturn() As Single
    Property AnnualPercentReturn() As Single
    Property AveragePercentInvested() As Single
    Property MaxDrawdown() As Single
    Property MaxDrawdownPercent() As Single
    Property ReturnvsDrawdown() As Single
    Property NumberOfTrades() As Integer
    Property HitRate() As Single
    Property ProfitPerTrade() As Single
End Interface
