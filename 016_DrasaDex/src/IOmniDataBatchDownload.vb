' Declares a batch data-download service. Initialize supplies a data path, credentials and a
' maintenance flag. InitializeSymbolType, Refresh and CheckDataInstallStatus work per symbol type,
' while the per-symbol calls download, delete or test stored data. Results come back as Booleans,
' dates or ByRef arrays, and Terminate ends use of the service.
Imports System.Runtime.InteropServices
''' <summary>
'''     CEdit Omni Data ini using current connection
''' <seealso cref="IOmniDataDownload">defintion of IOmniDataDownload</seealso>
''' </summary>
<Guid("DFC1E7AE-4C93-4C47-8D3A-683599876920")> _
Public Interface IOmniDataBatchDownload
    ReadOnly Property IsOmniDataCurrentFeed() As Boolean
    Sub Initialize(ByVal sDataPath As String, ByVal sUser As String, ByVal sPassWord As String, ByVal bMaintenance As Boolean)
    Sub InitializeSymbolType(ByVal nSymbolType As enuSymbolType, ByVal bAutomatic As Boolean)
    Sub CheckDataInstallStatus(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bUsingOmniDataFeed As Boolean)
    Sub Terminate()
    Sub Refresh(ByVal nSymbolType As enuSymbolType)
    Sub EditSettings(ByVal sIniPath As String)
    Function DownloadSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    ''' <summary>
    ''' The symbol-type array comes with an explicit count, nNumSymbolTypes, rather than relying on
    ''' its length. The two ByRef Boolean arrays return update flags for the symbols database and
    ''' the field lists.
    ''' </summary>
    Function DownloadBatch(ByVal nWndParent As Integer, ByVal bSilent As Boolean, ByRef anSymbolType() As enuSymbolType, ByVal nNumSymbolTypes As Integer, ByVal bData As Boolean, ByVal bSelectedScansOnly As Boolean, ByVal bMoveToLeftOfFL As Boolean, ByRef abSymbolsDBUpdated() As Boolean, ByRef abFieldsListUpdated() As Boolean) As Boolean
    ''' <summary>
    ''' First of three delete variants: the whole symbol here, then data after dDeleteAfterDate,
    ''' then a number of bars given by nNumBarsToDelete.
    ''' </summary>
    Function DeleteSymbolData(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As Boolean
    Function DeleteSymbolDataByDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal dDeleteAfterDate As Date) As Boolean
    Function DeleteSymbolDataByBars(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal nNumBarsToDelete As Integer) As Boolean
    Function QuotesLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType) As Date
    Function SubscriptionsLastUpdated(ByVal sCountry As String, ByVal nSymbolType As enuSymbolType, ByVal bData As Boolean) As Date
    ''' <summary>
    ''' The Boolean return value is distinct from the ByRef bOptionable answer, so callers need to
    ''' read both.
    ''' </summary>
    Function IsOptionableSymbol(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByRef bOptionable As Boolean) As Boolean
    Sub WaitOpenObjectsFinished()
    Sub DownloadEarningsCalendar(ByVal bForce As Boolean, ByVal sSymbol As String)

End Interface
