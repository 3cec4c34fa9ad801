Imports System.Runtime.InteropServices

''' <summary>
''' The Guid fixes this interface's COM identity; changing it breaks callers bound to the old value.
''' </summary>
<Guid("8A2729FD-6D9A-4C61-BCBF-A8B53F3D9767")> _
Public Interface IOmniScans
    ''' <summary>Loads the data needed by IOmniScans from the Profile Database</summary>
    ReadOnly Property IsInitialized() As Boolean

    ''' <summary>Initializes sets the data path and the sets the current database for the requests</summary>
    ''' <param name="sProfileDatabase">Path to the profile database</param>
    ''' <param name="nSymbolType">symbol type of the database</param>
    ''' <param name="bMaintenance">true for running a maintenance/download with no strategy to avoid consistency checks</param>
    ''' <remarks>InitializeDatabase is used when requests are for a given database. In such a case, former queries which
    ''' were pass the database look up the same information.</remarks>
    Sub Initialize(ByVal sProfileDatabase As String, ByVal nSymbolType As enuSymbolType, ByVal bMaintenance As Boolean)

#Region "Scanlist SQL"

    ''' <summary>SQL command for WatchListStaticList table of Profile Database</summary>
    Function GetStaticListsAnalyzedSQL(ByVal dbProfile As DAO.Database) As String

    ''' <summary>SQL command for ScanListFilter table of Profile database</summary>
    Function GetScanListsAnalyzedSQL(ByVal dbProfile As DAO.Database) As String

    ''' <summary>SQL command for Positions table (used by PositionOpen)</summary>
    Function GetPositionsAnalyzedSQL() As String

    ''' <summary>Returns the SQL condition for a given list (position, scan or static list)</summary>
    ''' <param name="sListID">Guid of list. Use Empty Guid to return all omni analyzed</param>
    ''' <param name="bAnalyzedOnly">true if query is only analyzed symbols</param>
    ''' <param name="bStaticList">By ref true if Static List</param>
    ''' <param name="bListExists">True if list exists</param>
    ''' <returns>SQL string or null if not exists</returns>
    Function GetListFilter(ByVal sListID As String, ByVal bAnalyzedOnly As Boolean, ByRef bStaticList As Boolean, ByRef bListExists As Boolean) As String

#End Region

#Region "Omni Financials"

    ''' <summary>Called by HoldingsList while loading index constituents. Allows to check if fundamentals (in general ETF information) are ready
    ''' to be used. It also avoids creation of Watchlist class in initialization threads paths. Creation of Watchlist classes 
    ''' from threasd paths that are not user thread paths can lead to create other threads of same kind.</summary>
    ReadOnly Property ETFDataReady() As Boolean

    ''' <summary>Called by ETFFamiliesFieldLists. Returns sorted array (by family ID) of the names and Ids of all ETF families 
    ''' in Database. Called at each instantiation of Field List editor.</summary>
    ''' <param name="anETFFamilyIDs">By ref array of the ETF family ids, sorted by ID, Guid generated</param>
    ''' <param name="asETFFamilyNames">By ref array of the ETF family names, sorted by ID</param>
    ''' <returns>Number of families returned</returns>
    Function GetETFFamilies(ByRef anETFFamilyIDs() As Integer, ByRef asETFFamilyNames() As String) As Integer

    ''' <summary>Called by ETFCategoriesFieldLists. Returns sorted array (by family ID) of the names and Ids of all ETF categories 
    ''' in Database. Called at each instantiation of Field List editor.</summary>
    ''' <param name="anETFCategoryIDs">By ref array of the ETF category ids, sorted by ID, Guid generated</param>
    ''' <param name="asETFCategoryNames">By ref array of the ETF category names, sorted by ID</param>
    ''' <returns>Number of categories returned</returns>
    Function GetETFCategories(ByRef anETFCategoryIDs() As Integer, ByRef asETFCategoryNames() As String) As Integer

    ''' <summary>Returns the values of a financial field for a given symbol as defined by its identifier</summary>
    ''' <param name="sSymbol">Symbol identifier fields</param>
    ''' <param name="nFundamental">financial field identifier</param>
    ''' <param name="adDates">array of sought dates (date part) returned by GetDates</param>
    ''' <returns>array of values</returns>
    Function GetFundamentalsSingle(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFundamental As enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Single()

    ''' <summary>Returns the dats of a financial field for a given symbol as defined by its identifier</summary>
    ''' <param name="sSymbol">Symbol identifier fields</param>
    ''' <param name="nFundamental">financial field identifier</param>
    ''' <param name="adDates">array of sought dates (date part) returned by GetDates</param>
    ''' <returns>array of dates</returns>
    Function GetFundamentalsDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nFundamental As enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Date()


#End Region

#Region "OmniScans Lists"

    ''' <summary>
    ''' List Ids are Strings here and in IOmniScansList.Id, matching the String sListID that
    ''' GetListFilter takes.
    ''' </summary>
    Function ListIdFromListName(sListName As String) As String

    ''' <summary>
    ''' The return type is the concrete List(Of IOmniScansList), not an interface; changing it
    ''' breaks binary compatibility for compiled callers. bSelectedOnly narrows which lists are
    ''' returned.
    ''' </summary>
    Function GetOmniScansLists(bSelectedOnly As Boolean) As List(Of IOmniScansList)

#End Region

End Interface
