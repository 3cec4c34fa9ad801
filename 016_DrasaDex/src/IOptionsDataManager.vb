' Declares the manager that loads, unloads, updates and sorts optionables keyed by symbol,
' country, exchange and symbol type. Updates run synchronously, in full or partial form, or
' asynchronously through a Begin/End pair whose callback type is the nested delegate. Busy and
' OptionableLastUpdated report state separately from the update calls.
Imports System.Runtime.InteropServices
Imports System.Collections.Generic

''' <summary>Interface to OptionsDataManager Methods. The OptionsDataManager contains and manages Optionables in different ways.</summary>
<Guid("7720AEB3-3CB9-4B4A-99D9-9227E4840A71")> _
Public Interface IOptionsDataManager
    ''' <summary>
    ''' Completion callback type for BeginUpdateOptionable. It receives the same result type that
    ''' method returns.
    ''' </summary>
    Delegate Sub UpdateOptionableAsyncCallback(ByVal oResult As CUpdateOptionableAsyncResult)

    ReadOnly Property Busy() As Boolean
    Function UpdateOptionsData(ByVal hWnd As Integer, _
                        ByVal bShowProgress As Boolean, _
                        ByVal bForce As Boolean) As Boolean
    ''' <summary>
    ''' Returns the IOptionable for the four-part symbol key. UnloadOptionable takes that object
    ''' back and returns an Integer.
    ''' </summary>
    Function LoadOptionable(ByVal sSymbol As String, _
                            ByVal sCountry As String, _
                            ByVal sExchange As String, _
                            ByVal nSymbolType As enuSymbolType) As IOptionable

    Function UnloadOptionable(ByVal oOptionable As IOptionable) As Integer

    ''' <summary>
    ''' bChain and bModeledData select what is refreshed, and bForce is a separate flag.
    ''' </summary>
    Function UpdateOptionable(ByVal sSymbol As String, _
                                   ByVal sCountry As String, _
                                   ByVal sExchange As String, _
                                   ByVal nSymbolType As enuSymbolType, _
                                   ByVal bChain As Boolean, _
                                   ByVal bModeledData As Boolean, _
                                   ByVal bForce As Boolean) As Boolean

    ''' <summary>
    ''' Partial refresh around the reference contracts. The minus/plus counts give a strike window
    ''' and a month window on each side, and bIncludeWeekly covers weekly contracts.
    ''' </summary>
    Function UpdateOptionablePartial(ByVal sSymbol As String, _
                                           ByVal sCountry As String, _
                                           ByVal sExchange As String, _
                                           ByVal nSymbolType As enuSymbolType,
                                           ByVal oRefContracts As List(Of IOption),
                                           ByVal nMinusStrikes As Integer,
                                           ByVal nPlusStrikes As Integer,
                                           ByVal nMinusMonths As Integer,
                                           ByVal nPlusMonths As Integer,
                                           ByVal bIncludeWeekly As Boolean,
                                           ByVal bForce As Boolean) As Boolean

    Function OptionableLastUpdated(ByVal sSymbol As String, _
                                   ByVal sCountry As String, _
                                   ByVal sExchange As String, _
                                   ByVal nSymbolType As enuSymbolType) As Date

    ''' <summary>
    ''' Same key and flags as UpdateOptionable but without bForce. It takes oState and oCallback in
    ''' the usual .NET Begin/End asynchronous pattern.
    ''' </summary>
    Function BeginUpdateOptionable(ByVal sSymbol As String, _
                                           ByVal sCountry As String, _
                                           ByVal sExchange As String, _
                                           ByVal nSymbolType As enuSymbolType, _
                                           ByVal bChain As Boolean, _
                                           ByVal bModeledData As Boolean, _
                                           ByVal oState As Object, _
                                           ByVal oCallback As UpdateOptionableAsyncCallback) As CUpdateOptionableAsyncResult

    ''' <summary>
    ''' Takes IAsyncResult rather than CUpdateOptionableAsyncResult, matching the standard End
    ''' method signature for the returned result.
    ''' </summary>
    Sub EndUpdateOptionable(ByVal oResult As IAsyncResult)

    ''' <summary>
    ''' Per-symbol form of IOptionable.Sort, with the same stock price, comparer and force-sort
    ''' flag.
    ''' </summary>
    Sub Sort(ByVal sSymbol As String, ByVal fStock As Single, ByVal oComparer As IComparer, ByVal bForceSort As Boolean)

End Interface
