Imports System.IO
Imports DrasaDex

' Commission and slippage settings of an account (039 CTesting, the paper broker's accounts).
Public Class CCommissions
	Implements ICommissions

	''' <summary>
	''' Holds an account's commission and slippage settings as 27 plain properties that ICommissions
	''' exposes, and moves them as a whole. ToBinary and FromBinary write and read the same 27
	''' values in one fixed order, and SetCommissions copies them from any other ICommissions.
	''' Nothing here checks or combines the values. The binary form has no header or length, so it
	''' stays readable only while both methods keep the same fields in the same order.
	''' </summary>
	Public Property CommissionStocks As Double Implements ICommissions.CommissionStocks
	Public Property CommissionTypeStocks As enuCalculationMethod Implements ICommissions.CommissionTypeStocks
	Public Property CommissionReferenceStocks As enuCommissionReference Implements ICommissions.CommissionReferenceStocks
	Public Property MaxCommissionEnabled As Boolean Implements ICommissions.MaxCommissionEnabled
	Public Property MaxCommission As Double Implements ICommissions.MaxCommission
	Public Property MaxCommissionType As enuCalculationMethod Implements ICommissions.MaxCommissionType
	Public Property MinCommissionEnabled As Boolean Implements ICommissions.MinCommissionEnabled
	Public Property MinCommission As Double Implements ICommissions.MinCommission
	Public Property IncrementalCommissionEnabled As Boolean Implements ICommissions.IncrementalCommissionEnabled
	Public Property IncrementalCommission As Double Implements ICommissions.IncrementalCommission
	Public Property IncrementalCommissionType As enuCalculationMethod Implements ICommissions.IncrementalCommissionType
	''' <summary>
	''' The only Integer among the properties; it is stored and copied, and used by no calculation
	''' in this class.
	''' </summary>
	Public Property IncrementalCommissionLimit As Integer Implements ICommissions.IncrementalCommissionLimit
	Public Property CommissionFunds As Double Implements ICommissions.CommissionFunds
	Public Property CommissionTypeFunds As enuCalculationMethod Implements ICommissions.CommissionTypeFunds
	Public Property CommissionOptionsPerTrade As Double Implements ICommissions.CommissionOptionsPerTrade
	Public Property CommissionOptionsPerContract As Double Implements ICommissions.CommissionOptionsPerContract
	Public Property CommissionFutures As Double Implements ICommissions.CommissionFutures
	Public Property CommissionTypeFutures As enuCalculationMethod Implements ICommissions.CommissionTypeFutures
	Public Property CommissionReferenceFutures As enuCommissionReference Implements ICommissions.CommissionReferenceFutures
	Public Property SlippageStocks As Double Implements ICommissions.SlippageStocks
	Public Property SlippageTypeStocks As enuCalculationMethod Implements ICommissions.SlippageTypeStocks
	Public Property SlippageFunds As Double Implements ICommissions.SlippageFunds
	Public Property SlippageTypeFunds As enuCalculationMethod Implements ICommissions.SlippageTypeFunds
	Public Property SlippageOptions As Double Implements ICommissions.SlippageOptions
	Public Property SlippageTypeOptions As enuCalculationMethod Implements ICommissions.SlippageTypeOptions
	Public Property SlippageFutures As Double Implements ICommissions.SlippageFutures
	Public Property SlippageTypeFutures As enuCalculationMethod Implements ICommissions.SlippageTypeFutures

	''' <summary>
	''' Each Double takes 8 bytes, each enum is written as its Int32 value in 4 bytes, and each
	''' Boolean takes 1 byte: 12 Doubles, 12 Int32s (IncrementalCommissionLimit among them) and 3
	''' Booleans make 147 bytes.
	''' </summary>
	Public Sub ToBinary(oWriter As BinaryWriter) Implements ICommissions.ToBinary
		oWriter.Write(CommissionStocks)
		oWriter.Write(CInt(CommissionTypeStocks))
		oWriter.Write(CInt(CommissionReferenceStocks))
		' Each of the three Enabled flags is written just before the value it goes with:
		' MaxCommissionEnabled here, then MaxCommission.
		oWriter.Write(MaxCommissionEnabled)
		oWriter.Write(MaxCommission)
		' MaxCommission's own method, separate from the stocks' method written above.
		oWriter.Write(CInt(MaxCommissionType))
		oWriter.Write(MinCommissionEnabled)
		oWriter.Write(MinCommission)
		oWriter.Write(IncrementalCommissionEnabled)
		oWriter.Write(IncrementalCommission)
		oWriter.Write(CInt(IncrementalCommissionType))
		' A plain Integer, written as is rather than as an enum.
		oWriter.Write(IncrementalCommissionLimit)
		oWriter.Write(CommissionFunds)
		oWriter.Write(CInt(CommissionTypeFunds))
		' Options have two amounts, per trade and per contract, and no calculation method of their
		' own.
		oWriter.Write(CommissionOptionsPerTrade)
		oWriter.Write(CommissionOptionsPerContract)
		oWriter.Write(CommissionFutures)
		oWriter.Write(CInt(CommissionTypeFutures))
		oWriter.Write(CInt(CommissionReferenceFutures))
		' The four slippage pairs follow the commissions, each an amount then its method: stocks,
		' funds, options, futures.
		oWriter.Write(SlippageStocks)
		oWriter.Write(CInt(SlippageTypeStocks))
		oWriter.Write(SlippageFunds)
		oWriter.Write(CInt(SlippageTypeFunds))
		oWriter.Write(SlippageOptions)
		oWriter.Write(CInt(SlippageTypeOptions))
		oWriter.Write(SlippageFutures)
		oWriter.Write(CInt(SlippageTypeFutures))
	End Sub

	''' <summary>
	''' Reads the fields back in exactly the order ToBinary wrote them. A field added, removed or
	''' moved in one method but not the other shifts every later value, and a stream that ends early
	''' throws EndOfStreamException.
	''' </summary>
	Public Sub FromBinary(oReader As BinaryReader) Implements ICommissions.FromBinary
		CommissionStocks = oReader.ReadDouble()
		' The Int32 is cast to the enum without a check, so a number with no named member is kept
		' as it is.
		CommissionTypeStocks = CType(oReader.ReadInt32(), enuCalculationMethod)
		CommissionReferenceStocks = CType(oReader.ReadInt32(), enuCommissionReference)
		' ReadBoolean takes one byte, matching the single byte that Write(Boolean) gives.
		MaxCommissionEnabled = oReader.ReadBoolean()
		MaxCommission = oReader.ReadDouble()
		MaxCommissionType = CType(oReader.ReadInt32(), enuCalculationMethod)
		MinCommissionEnabled = oReader.ReadBoolean()
		MinCommission = oReader.ReadDouble()
		IncrementalCommissionEnabled = oReader.ReadBoolean()
		IncrementalCommission = oReader.ReadDouble()
		IncrementalCommissionType = CType(oReader.ReadInt32(), enuCalculationMethod)
		' Read as Int32 to match the Integer that ToBinary writes.
		IncrementalCommissionLimit = oReader.ReadInt32()
		CommissionFunds = oReader.ReadDouble()
		CommissionTypeFunds = CType(oReader.ReadInt32(), enuCalculationMethod)
		CommissionOptionsPerTrade = oReader.ReadDouble()
		CommissionOptionsPerContract = oReader.ReadDouble()
		CommissionFutures = oReader.ReadDouble()
		CommissionTypeFutures = CType(oReader.ReadInt32(), enuCalculationMethod)
		CommissionReferenceFutures = CType(oReader.ReadInt32(), enuCommissionReference)
		SlippageStocks = oReader.ReadDouble()
		SlippageTypeStocks = CType(oReader.ReadInt32(), enuCalculationMethod)
		SlippageFunds = oReader.ReadDouble()
		SlippageTypeFunds = CType(oReader.ReadInt32(), enuCalculationMethod)
		SlippageOptions = oReader.ReadDouble()
		SlippageTypeOptions = CType(oReader.ReadInt32(), enuCalculationMethod)
		SlippageFutures = oReader.ReadDouble()
		SlippageTypeFutures = CType(oReader.ReadInt32(), enuCalculationMethod)
	End Sub

	''' <summary>
	''' Copies all 27 values through the interface, so oCommissions may be any ICommissions. Passing
	''' this object itself leaves it unchanged, and Nothing throws at the first read.
	''' </summary>
	Public Sub SetCommissions(oCommissions As ICommissions) Implements ICommissions.SetCommissions
		CommissionStocks = oCommissions.CommissionStocks
		CommissionTypeStocks = oCommissions.CommissionTypeStocks
		CommissionReferenceStocks = oCommissions.CommissionReferenceStocks
		MaxCommissionEnabled = oCommissions.MaxCommissionEnabled
		MaxCommission = oCommissions.MaxCommission
		MaxCommissionType = oCommissions.MaxCommissionType
		MinCommissionEnabled = oCommissions.MinCommissionEnabled
		MinCommission = oCommissions.MinCommission
		IncrementalCommissionEnabled = oCommissions.IncrementalCommissionEnabled
		IncrementalCommission = oCommissions.IncrementalCommission
		IncrementalCommissionType = oCommissions.IncrementalCommissionType
		IncrementalCommissionLimit = oCommissions.IncrementalCommissionLimit
		CommissionFunds = oCommissions.CommissionFunds
		CommissionTypeFunds = oCommissions.CommissionTypeFunds
		CommissionOptionsPerTrade = oCommissions.CommissionOptionsPerTrade
		CommissionOptionsPerContract = oCommissions.CommissionOptionsPerContract
		CommissionFutures = oCommissions.CommissionFutures
		CommissionTypeFutures = oCommissions.CommissionTypeFutures
		CommissionReferenceFutures = oCommissions.CommissionReferenceFutures
		SlippageStocks = oCommissions.SlippageStocks
		SlippageTypeStocks = oCommissions.SlippageTypeStocks
		SlippageFunds = oCommissions.SlippageFunds
		SlippageTypeFunds = oCommissions.SlippageTypeFunds
		SlippageOptions = oCommissions.SlippageOptions
		SlippageTypeOptions = oCommissions.SlippageTypeOptions
		SlippageFutures = oCommissions.SlippageFutures
		SlippageTypeFutures = oCommissions.SlippageTypeFutures
	End Sub

	Public Function CalculateCommissions(oProfitData As IProfitData, nSymbolType As enuSymbolType, dQuantity As Double, dPrice As Double, bEntry As Boolean) As Double Implements ICommissions.CalculateCommissions
		Throw New NotSupportedException()
	End Function

End Class
