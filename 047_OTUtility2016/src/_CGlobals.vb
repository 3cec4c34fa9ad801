Option Explicit On

' The interface CGlobals names in its Implements clauses: the members it exposes to the program's other parts.
Public Interface _CGlobals
    ''' <summary>
    ''' Every member is a read-write Property, including the object-valued ones. An implementing
    ''' class must therefore supply both a Get and a Set for each.
    ''' </summary>
    Property ServerGameMode() As Boolean
    Property GameModeShowSymbols() As Boolean
    Property GameModeShowGroups() As Boolean
    Property BadTicksFilter() As DrasaDex.enuBadTicksFilter
    Property GameMarketDate() As DateTime
    Property LabMarketDate() As DateTime
    Property ConfigDatabasePath() As String
    ''' <summary>
    ''' gdbProfile, gdbConfig and gdbSymbols are typed as DAO Database objects, so both implementers
    ''' and callers need the DAO library reference.
    ''' </summary>
    Property gdbProfile() As dao.Database
    Property gdbConfig() As dao.Database
    Property GroupTrader() As Boolean
    Property gbExit() As Boolean
    Property ExitStarted() As Boolean
    Property LabShowPatterns() As Boolean
    Property LabmodeDump() As Boolean
    Property LabModeStartDate() As DateTime
    Property LabModeEndDataDate() As DateTime
    Property LabModePatternStats() As Boolean
    Property OmniScans() As Boolean
    Property OnDemand() As Boolean
    Property MainPeriodicity() As DrasaDex.enuPeriodicity
    Property MainCompression() As Short
    Property SymbolDir() As String
    Property gdbSymbols() As dao.Database
    ''' <summary>
    ''' gcolProfiles is the non-generic SortedList, so its keys and values come out as Object and
    ''' must be cast.
    ''' </summary>
    Property gcolProfiles() As SortedList
    Property goMouseVB6() As CBusy
    Property goIni() As CIni
    Property goIniVB6() As DrasaDex.INSINI
    ''' <summary>
    ''' The module members from here down are typed by DrasaDex interfaces rather than classes, so
    ''' any implementation of those interfaces can be assigned.
    ''' </summary>
    Property goSeasonalityModule() As DrasaDex.ISeasonalityModuleBase
    Property goMoneyZoneModule() As DrasaDex.IMoneyZoneModuleBase
    Property goPairTraderModule() As DrasaDex.IPairTraderModuleBase
    Property goOmniDataDownload() As DrasaDex.IOmniDataDownload
    Property goOmniDataBatchDownload() As DrasaDex.IOmniDataBatchDownload
End Interface
