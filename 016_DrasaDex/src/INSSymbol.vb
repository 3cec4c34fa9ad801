Option Explicit On

''' <summary>
''' The Guid attribute ties this interface's COM identity to the constant INSSymbolGUID, so COM
''' clients match it by that identifier. The order of the members below also sets the COM vtable
''' layout, so inserting or reordering members changes the binary layout that existing clients
''' expect.
''' </summary>
<System.Runtime.InteropServices.Guid(INSSymbolGUID)>
Public Interface INSSymbol
    ''' <summary>
    ''' Initialize and GetSymbol take the same five-part key (symbol, country, exchange, symbol
    ''' type, client) in the same order, so one set of key values serves both calls. GetSymbol hands
    ''' back an INSSymbol.
    ''' </summary>
    Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sClient As String)
    Function GetSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sClient As String) As INSSymbol
    ''' <summary>
    ''' GetConfirmSymbol places tDPSymbol and bAdd between the key and sClient, so its arguments do
    ''' not line up by position with GetSymbol's. tDPSymbol is a tSymbol passed by reference, so its
    ''' fields can come back changed.
    ''' </summary>
    Function GetConfirmSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef tDPSymbol As tSymbol, ByVal bAdd As Boolean, ByVal sClient As String) As INSSymbol
    Sub Dispose()
    Sub BeginUpdate()
    Sub EndUpdate()
    ReadOnly Property Symbol() As String
    ReadOnly Property DisplaySymbol() As String
    ReadOnly Property Name() As String
    ReadOnly Property Country() As String
    ReadOnly Property Exchange() As String
    ReadOnly Property MainExchange() As String
    ReadOnly Property ExchangeAll() As String
    ReadOnly Property BrokerRoute() As String
    ''' <summary>
    ''' SymbolExistsInFL takes the symbol text and a bAdd flag like the one GetConfirmSymbol takes.
    ''' Country, exchange and symbol type are not among its arguments.
    ''' </summary>
    Function SymbolExistsInFL(ByVal sSymbol As String, ByVal bAdd As Boolean) As Boolean
    ReadOnly Property SymbolType() As enuSymbolType
    ReadOnly Property TickSize() As Double
    ReadOnly Property Commodity() As String
    ReadOnly Property Margin() As Double
    ReadOnly Property PriceFactor() As Double
    ReadOnly Property LotSize() As Double
    ReadOnly Property TypicalPrice() As Single
    ReadOnly Property FirstNoticeDate() As Date
    ReadOnly Property Pip() As Double
    ReadOnly Property Spread() As Double
    ReadOnly Property CurrencyRate() As Double
    ReadOnly Property Leverage() As Double
    ReadOnly Property GlobalCurrencyIndicator() As enuGlobalCurrencyIndicator
    ''' <summary>
    ''' FieldExists is the only field accessor that takes an enuFieldType. The typed Get and Set
    ''' pairs below take just the field name, so the type is chosen by which pair is called.
    ''' </summary>
    Function FieldExists(ByVal sField As String, ByVal nType As enuFieldType) As Boolean
    Function GetString(ByVal sField As String) As String
    Sub SetString(ByVal sField As String, ByVal sValue As String)
    Function GetLong(ByVal sField As String) As Integer
    Sub SetLong(ByVal sField As String, ByVal lValue As Integer)
    Function GetDouble(ByVal sField As String) As Double
    Sub SetDouble(ByVal sField As String, ByVal dValue As Double)
    ''' <summary>
    ''' GetDate and SetDate are the only pair with a bConfirm flag, and SetDate puts it before the
    ''' value. Every setter takes the value as its last argument.
    ''' </summary>
    Function GetDate(ByVal sField As String, ByVal bConfirm As Boolean) As Date
    Sub SetDate(ByVal sField As String, ByVal bConfirm As Boolean, ByVal dValue As Date)
    Function GetBoolean(ByVal sField As String) As Boolean
    Sub SetBoolean(ByVal sField As String, ByVal bValue As Boolean)
    ReadOnly Property InFocusList() As Boolean
End Interface
