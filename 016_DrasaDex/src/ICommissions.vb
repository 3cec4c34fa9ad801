' Holds commission and slippage settings for stocks, funds, options and futures, each amount
' paired with a calculation method. Minimum, maximum and incremental commissions each have their
' own Enabled flag. CalculateCommissions combines these settings with a symbol type, quantity,
' price and entry-or-exit flag to produce a Double fee. The settings are copied from another
' object with SetCommissions and persisted through ToBinary and FromBinary.
Option Explicit On

Imports System.IO

Public Interface ICommissions
    Property CommissionStocks() As Double
    Property CommissionTypeStocks() As enuCalculationMethod
    Property CommissionReferenceStocks() As enuCommissionReference
    Property MaxCommissionEnabled() As Boolean
    Property MaxCommission() As Double
    Property MaxCommissionType() As enuCalculationMethod
    Property MinCommissionEnabled() As Boolean
    Property MinCommission() As Double
    Property IncrementalCommissionEnabled() As Boolean
    Property IncrementalCommission() As Double
    Property IncrementalCommissionType() As enuCalculationMethod
    Property IncrementalCommissionLimit() As Integer
    Property CommissionFunds() As Double
    Property CommissionTypeFunds() As enuCalculationMethod
    Property CommissionOptionsPerTrade() As Double
    Property CommissionOptionsPerContract() As Double
    Property CommissionFutures() As Double
    Property CommissionTypeFutures() As enuCalculationMethod
    Property CommissionReferenceFutures() As enuCommissionReference

    Property SlippageStocks() As Double
    Property SlippageTypeStocks() As enuCalculationMethod
    Property SlippageFunds() As Double
    Property SlippageTypeFunds() As enuCalculationMethod
    Property SlippageOptions() As Double
    Property SlippageTypeOptions() As enuCalculationMethod
    Property SlippageFutures() As Double
    Property SlippageTypeFutures() As enuCalculationMethod

    ''' <summary>
    ''' FromBinary must read the fields in the same order and types that ToBinary writes them,
    ''' because BinaryReader has no field markers to resynchronise on.
    ''' </summary>
    Sub ToBinary(oWriter As BinaryWriter)
    Sub FromBinary(oReader As BinaryReader)
    Sub SetCommissions(oCommissions As ICommissions)
    Function CalculateCommissions(oProfitData As IProfitData, nSymbolType As enuSymbolType, dQuantity As Double, dPrice As Double, bEntry As Boolean) As Double
End Interface
