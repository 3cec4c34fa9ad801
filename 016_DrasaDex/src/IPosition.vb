' Declares one position in an instrument for an account, with its entry and exit data, quantities,
' profit and loss, and a list of transactions. Transactions are added, edited and deleted by
' number, and are read back as value-type records through the default indexer or as a whole array.
' A position can be written to and read from a binary stream, cloned, or have its properties
' copied from another position. Positions must be comparable so they can be sorted.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports System.ComponentModel

<Guid("1A9AD615-B989-4E0D-8516-DC10B1634061")> _
Public Interface IPosition
    Inherits System.IComparable

    'Public Structures --------------------------------------------------------------------------------
    <Guid("2637FF5F-84C3-4D9E-9D00-368ECC77F035")> _
    Structure TypePositionTransaction
        ''' <summary>
        ''' Marshals the order number as a COM BSTR when the structure crosses into unmanaged code.
        ''' </summary>
        <MarshalAs(UnmanagedType.BStr)> Dim sOrderNumber As String
        Dim dTransDate As Date
        Dim nOrderAction As IOrder.enuOrderAction
        Dim nOrderType As IOrder.enuOrderType
        Dim fQuantity As Single
        Dim dPrice As Double
        Dim dCommission As Double
        Dim dFees As Double
        Dim dAmount As Double
        ''' <summary>
        ''' Marks the transaction as part of a multi-leg order; AddTransaction takes this flag as
        ''' its fifth argument.
        ''' </summary>
        Dim bMultiLeg As Boolean
    End Structure

    'Public Methods -------------------------------------------------------------------------------
    Sub ToBinary(ByVal oWriter As System.IO.BinaryWriter)
    Sub FromBinary(ByVal oReader As System.IO.BinaryReader)
    ''' <summary>
    ''' Clone returns a new position, while CopyProperties fills an existing one from a source.
    ''' </summary>
    Function Clone() As IPosition
    Sub CopyProperties(ByVal oPositionSource As IPosition)

    Sub AddTransaction(ByVal sOrderNumber As String, ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal bMultiLeg As Boolean, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dFees As Double, ByVal dAmount As Double)
    ''' <summary>
    ''' The transaction is chosen by number, and the parameter list has no multi-leg flag or fees
    ''' argument, unlike AddTransaction.
    ''' </summary>
    Sub EditTransaction(ByVal nTransNumber As Integer, ByVal sOrderNumber As String, ByVal dTransDate As Date, ByVal nOrderAction As IOrder.enuOrderAction, ByVal nOrderType As IOrder.enuOrderType, ByVal fQuantity As Single, ByVal dPrice As Double, ByVal dCommission As Double, ByVal dAmount As Double)
    Sub DeleteTransaction(ByVal nTransNumber As Integer)

    'Properties -------------------------------------------------------------------------------
    Property AccountName() As String
    Property Symbol() As String
    Property Country() As String
    Property Exchange() As String
    Property SymbolType() As enuSymbolType
    ''' <summary>
    ''' These four fields name the underlying instrument of the position, apart from the position's
    ''' own Symbol, Country, Exchange and SymbolType.
    ''' </summary>
    Property UnderlyerSymbol() As String 'added 9/11/13
    Property UnderlyerCountry() As String 'added 9/11/13
    Property UnderlyerExchange() As String 'added 9/11/13
    Property UnderlyerSymbolType() As enuSymbolType 'added 9/11/13
    Property ManagerID() As String
    Property OptionContract() As IOption
    Property PriceFactor() As Double
    Property Margin() As Double
    Property Advisor() As Integer
    Property Memo() As String
    Property Periodicity() As enuPeriodicity
    Property Compression() As Short
    Property EntryDate() As Date
    Property ExitDate() As Date
    Property EntryPrice() As Double
    Property ExitPrice() As Double
    Property BarEntryDate() As Date
    Property BarExitDate() As Date
    Property LastPrice() As Double
    Property AggregateQuantity() As Single
    ''' <summary>
    ''' A separate quantity from AggregateQuantity; the pending buy and sell quantities are held
    ''' apart as well.
    ''' </summary>
    Property CloseableQuantity() As Single
    Property PendingBuyQuantity() As Single
    Property PendingSellQuantity() As Single
    Property BarsInTrade() As Integer
    Property CurrentPL() As Double
    Property RealizedPL() As Double
    Property CurrentCommission() As Double
    ReadOnly Property NumTransactions() As Integer
    ''' <summary>
    ''' TypePositionTransaction is a structure, so the indexer returns a copy, and setting fields on
    ''' that copy does not change the stored transaction.
    ''' </summary>
    Default ReadOnly Property Transaction(ByVal nIndex As Integer) As TypePositionTransaction
    ''' <summary>
    ''' The array holds structure values, so editing its elements does not alter the position; use
    ''' EditTransaction instead.
    ''' </summary>
    ReadOnly Property Transactions() As TypePositionTransaction()

End Interface
