Imports System.IO
''' <summary>Represents an option contract, but does not provide its market data
''' For market data see <see cref="IOptionContract">IOptionContract</see></summary>
Public Interface IOption
    Inherits IComparable
    ''' <summary>
    ''' Clone returns a new IOption, while CopyProperties overwrites an existing instance from
    ''' oSource.
    ''' </summary>
    Function Clone() As IOption
    Sub CopyProperties(ByVal oSource As IOption)
    ''' <summary>
    ''' ToBinary and FromBinary must write and read the same fields in the same order, or data
    ''' written earlier will not load back.
    ''' </summary>
    Sub ToBinary(ByVal oWriter As BinaryWriter)
    Sub FromBinary(ByVal oReader As BinaryReader)

    ''' <summary>Symbol in OT symbology</summary>
    ''' <remarks>For type IB, it is built as follows:
    ''' IBM_100313C00100000 symbol is &lt;UA symbol&gt;_&lt;YYMMDD&gt;&lt;C/P&gt;&lt;Strike price*1000 to eight digits&gt;
    ''' The Underlyer's symbol might be changed if the underlyer was renamed (a reverse split or a spin off). It is thus
    ''' not guaranteed that the strike and expiration hold in the symbol. The latter only hold for contracts bought from the vendor.
    ''' </remarks>
    Property Symbol() As String

    ''' <summary>If the symbol of the option was changed, it keeps its old symbol through  its old symbol (ex:: verizon (VZ_xxxxxx) becomes AT&amp;T)</summary>
    Property OldSymbol() As String

    ''' <summary>OT symbol of the underlying</summary>
    Property UnderlyingSymbol() As String

    ''' <summary>Returns true if the contract is a call, false otherwise</summary>
    Property [Call]() As Boolean

    ''' <summary>The strike price of the contract</summary>
    Property StrikePrice() As Single

    ''' <summary>The expiration date of the contract</summary>
    Property ExpirationDate() As Date

    ''' <summary>The unit for the contract. If the contract is adjusted for unusual events (spin off, split for example)</summary>
    ''' <remarks>Ex a 2:1 forward split will have a unit of 2</remarks>
    Property Unit() As Integer

    ''' <summary>Some option chain as those downloaded from IB contain theoretical options. Their chain is built
    ''' from option contracts with different strikes.</summary>
    Property IsFromRealChain() As Boolean

    Property Type As enuOptionType

    ReadOnly Property IsRegular As Boolean


    ReadOnly Property IsWeekly As Boolean


    ReadOnly Property IsQuarterly As Boolean


End Interface
