Imports System.Collections.Generic
Imports System.Runtime.InteropServices

''' <summary>Represents a symbol that supports options.</summary>
''' <remarks>The chain of this symbol is updated each session.</remarks>
<Guid("7A107DE0-D4A5-4EAE-BA53-CC5033A809A8")> _
Public Interface IOptionable

    ''' <summary>True if this symbol supports options.</summary>
    Property SupportsOptions As Boolean

    ''' <summary>Chain of contracts on the date in this symbol history.</summary>
    ''' <remarks>For historical dates, the returned oIOption item on the given date
    ''' queried with GetOptionContractAttrib, GetOptionContract, GetIndexOf re-use oIOptionContract
    ''' because it is arduous to retrieve a particular contract on a particular date. However, the IOption
    ''' audirnt member is updated to the right value so the Copy method can be use to
    ''' create a snapshot by reading the chain as of that date</remarks>
    Default ReadOnly Property Chain(ByVal bCall As Boolean) As IList(Of IOptionContract)

    ''' <summary>
    ''' Per the Sort remarks, passing Comparer.Default sorts by this field.
    ''' </summary>
    Property SortField() As enuSortingField

    ''' <summary>This field identifies the last time the options chain was updated.</summary>
    Property LastUpdated As Date

    Property MostRecentQuoteTime As Date

    ''' <summary>Returns true if the optionable as a chain.</summary>
    ReadOnly Property HasChain() As Boolean

    ReadOnly Property HasWeeklyOptions As Boolean

    ''' <summary>Returns the date of the first contract downloaded in History Chain</summary>
    ReadOnly Property HistoryStartDate() As Date

    ''' <summary>Returns the integral of the volume for a given date and option type for each the market date of an underlying symbol</summary>
    ''' <param name="bCall">True for a call, False for a put</param>
    ''' <param name="adDates">Sorted array of market date used to integrate each expiration dates</param>
    ''' <returns>array of volume copied to each market date with integration for each expiration</returns>
    ''' <remarks>The option strategy must request optionabledata and open this optionable with its historical chain
    ''' prior to calling this method. If the option contracts do not pass the volume filters set by the user, they are not 
    ''' integrated even if they are part of the information downloaded and passed on to the option strategy</remarks>
    Function VolumeSum(ByVal bCall As Boolean, ByVal adDates() As Date) As Single()

    ''' <summary>Returns the integral of the open interest for a given date and option type for each the market date of an underlying symbol</summary>
    ''' <param name="bCall">True for a call, False for a put</param>
    ''' <param name="adDates">Sorted array of market date used to integrate each expiration dates</param>
    ''' <returns>array of open interest copied to each market date with integration for each expiration</returns>
    ''' <remarks>The option strategy must request optionabledata and open this optionable with its historucal chain
    ''' prior to calling this method. If the option contracts do not pass the open interest filters set by the user, they are not 
    ''' integrated even if they are part of the information downloaded and passed on to the option strategy</remarks>
    Function OpenInterestSum(ByVal bCall As Boolean, ByVal adDates() As Date) As Single()

    ''' <summary>
    ''' fInterestRate and fImpliedVolatility are ByRef outputs beside the Boolean result; the other
    ''' arguments pick the contract and the stock price on dForDate.
    ''' </summary>
    Function GetOptionStats(ByVal dForDate As Date, _
                            ByVal bCall As Boolean, _
                            ByVal fStrikePrice As Single, _
                            ByVal dExpirationDate As Date, _
                            ByVal fStockPrice As Single, _
                            ByRef fInterestRate As Single, _
                            ByRef fImpliedVolatility As Single) As Boolean

    Function ImpliedVolatilityUnderlier(ByVal dOnDate As Date) As Single

    ''' <summary>
    ''' ImpliedVolatility, OptionPrice and OptionPriceEx take the same five arguments, so a caller
    ''' swapping one name for another still compiles.
    ''' </summary>
    Function ImpliedVolatility(ByVal dOnDate As Date, _
                               ByVal bCall As Boolean, _
                               ByVal fStrikePrice As Single, _
                               ByVal dExpirationDate As Date, _
                               ByVal fStockPrice As Single) As Single

    Function OptionPrice(ByVal dOnDate As Date, _
                         ByVal bCall As Boolean, _
                         ByVal fStrikePrice As Single, _
                         ByVal dExpirationDate As Date, _
                         ByVal fStockPrice As Single) As Single

    Function OptionPriceEx(ByVal dOnDate As Date, _
                           ByVal bCall As Boolean, _
                           ByVal fStrikePrice As Single, _
                           ByVal dExpirationDate As Date, _
                           ByVal fStockPrice As Single) As Single

    ''' <summary>Inits the HistoricalChain Dictionary and loads the first snapshot info for the LookBack analysis </summary>
    ''' <param name="oCallList"></param>
    ''' <param name="oPutList"></param>
    ''' <remarks>Cascade RemoveFromChain for each lookback month</remarks>
    Sub LoadHistChain(ByVal oCallList As SortedList(Of Date, IOption()), ByVal oPutList As SortedList(Of Date, IOption()))

    ''' <summary>Sorts the chain if not already sorted. </summary>
    ''' <param name="fStockPrice">The price of the underlying asset.</param>
    ''' <param name="oComparer">Comparer used to perform the sort (Comparer.Default to sort with the choose
    ''' sorting field)</param>
    ''' <param name="bForceSort">True to force the sort (to insure the chain is sorted with another comparer object)</param>
    Sub Sort(ByVal fStockPrice As Single, ByVal oComparer As IComparer, ByVal bForceSort As Boolean)

    ''' <summary>
    ''' SortHistorical takes no comparer or stock price, unlike Sort.
    ''' </summary>
    Sub SortHistorical()

    Sub ClearHistChain()

    Sub ClearTempCache(bForce As Boolean)

    ''' <summary>Returns index of the option contract with given information</summary>
    ''' <param name="fStrike">The strike price of the contract.</param>
    ''' <param name="dExpDate">The expiration date of the contract.</param>
    ''' <param name="bCall">The type of the contract.</param>
    ''' <returns>The index of the found option contract.</returns>
    Function GetIndexOf(ByVal fStrike As Single, ByVal dExpDate As Date, ByVal bCall As Boolean) As Integer

    ''' <summary>Returns option contract in actual chain referred by the given symbol.</summary>
    ''' <param name="sOptionSymbol">The symbol of the option to be searched.</param>
    ''' <remarks>No copy made, you should work as ReadOnly on the item.</remarks>
    Function GetOptionContract(ByVal sOptionSymbol As String) As IOptionContract

    ''' <summary>Returns option contract in historical chain referred by the given symbol.</summary>
    ''' <param name="sOptionSymbol">The symbol of the option to be searched.</param>
    ''' <returns>See Description.</returns>
    ''' <remarks>No copy made, you should work as ReadOnly on the item.
    ''' If the contract is not available at the given date because not bought deliberately from the broker
    ''' and re-assembled from theoritical chains (i.e. downloaded from IB), theoretical values for the open,
    ''' high, low and close are computed from the thorectical chain.</remarks>
    Function GetHistOptionContract(ByVal sOptionSymbol As String) As IOptionContract

    ''' <summary>Verifies if Option Symbol can be converted to option property
    ''' If so creates the option object and returns it</summary>
    ''' <param name="sOptionSymbol">Option Symbol to verify</param>
    ''' <returns>Option Object</returns>
    Function BuildHistContractFromOptionSymbol(ByVal sOptionSymbol As String) As IOptionContract

    ''' <summary>Returns option contract having a Nth strike in/out of the money</summary>
    ''' <param name="fAmount">Amount of money to be in/out of the money. If nMoneyOffset is enuATR (ATR Value), else the strike Distance.</param>
    ''' <param name="bITM">True to get In-the-Money values.</param>
    ''' <param name="nMoneyOffset">Option Contract Strike Offset</param>
    ''' <param name="nMonthIncrement">Option Contract of 1st, 2nd, 3rd Month.</param>
    ''' <param name="bCall">True for Call, False for Put.</param>
    ''' <param name="fStockPrice">Todays Stock Price</param>
    ''' <returns>The index of contract</returns>
    Function GetContractsByInTheMoney(ByVal fAmount As Single, _
                                      ByVal bITM As Boolean, ByVal nMoneyOffset As enuMoneyOffset, ByVal nOffsetToCurrentExpDate As Integer, ByVal nMonthIncrement As Integer, ByVal bCall As Boolean, _
                                      ByVal fStockPrice As Single, ByVal dDate As Date, ByVal sUnderlyerSymbol As String, ByVal bUseWeeklyOptions As Boolean, ByVal bRightEdge As Boolean) As IOptionContract

    ''' <summary>
    ''' The SortedList keeps its Date keys in ascending order under the default Date comparer, and
    ''' each key holds an array of contracts.
    ''' </summary>
    Function GetSortedChainGroupedByDate(ByVal bCall As Boolean, ByVal dCurrentDate As Date) As SortedList(Of Date, IOptionContract())

    ''' <summary>
    ''' Unlike the current-chain version, this takes no current date.
    ''' </summary>
    Function GetSortedHistChainGroupedByDate(ByVal bCall As Boolean) As SortedList(Of Date, IOptionContract())

    ''' <summary>Retrieves a modeled data history record if exists.</summary>
    ''' <param name="dDate">Modeled data date</param>
    ''' <returns>The record.</returns>
    ''' <remarks>To be called only  if oDp.IsOptionable True and after the Day Loop in Custom NS</remarks>
    Function GetModeledDataRecord(ByVal dDate As Date, ByRef tModeledData As TypeOptionableHistoryRecord) As Boolean

    ''' <summary>
    ''' No explicit values, so enuStrike is 0, enuATR is 1 and enuPoints is 2. Per the
    ''' GetContractsByInTheMoney remarks, fAmount is an ATR value for enuATR and a strike distance
    ''' otherwise.
    ''' </summary>
    Enum enuMoneyOffset
        enuStrike
        enuATR
        enuPoints
    End Enum

    Enum enuSortingField
        ''' <summary>
        ''' Default is a Visual Basic keyword, so the member name needs brackets. Its value 0 is
        ''' what an unset enuSortingField holds.
        ''' </summary>
        [Default] = 0
        InTheMoney
        Customized
    End Enum

End Interface
