Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' The trade-period manager (goTradePeriodMgr): the exchanges database, the default exchange, each exchange's
' trade periods by periodicity, and the exchange and holiday dialogs.
Public Class CTradePeriodMgr
    Implements ITradePeriodMgr

    Private msDefaultCountry As String = "US"
    Private msDefaultExchange As String = "NASDAQ"
    Private msSymbolsDBCountry As String = "US"
    Private ReadOnly mcolTradePeriods As New Dictionary(Of String, CTradePeriod)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly mcolTPPCs As New Dictionary(Of String, CTradePeriodPC)(StringComparer.OrdinalIgnoreCase)

    ' Opens (or creates, with the US exchanges) the exchanges database; empty names keep the defaults.
    Public Sub Initialize(ByVal sExchangesDB As String, ByVal sDefaultCountry As String, ByVal sDefaultExchange As String, ByVal sSymbolsDBCountry As String)
        If goTZManager Is Nothing Then goTZManager = New CTimeZonesManager
        goSystemTimeZone = goTZManager(enuNSTimeZone.enuTZSystem)
        gdbExchanges = New CADOConnection("Data Source=" & sExchangesDB)
        If Not gdbExchanges.TableExists("ExchangeInfo") Then CreateDatabase()
        If sDefaultCountry <> "" Then msDefaultCountry = sDefaultCountry
        If sDefaultExchange <> "" Then msDefaultExchange = sDefaultExchange
        If sSymbolsDBCountry <> "" Then msSymbolsDBCountry = sSymbolsDBCountry
    End Sub

    Public Sub Terminate()
        For Each oTP As CTradePeriodPC In mcolTPPCs.Values
            oTP.Destroy()
        Next
        mcolTPPCs.Clear()
        mcolTradePeriods.Clear()
        If Not gdbExchanges Is Nothing Then gdbExchanges.Close()
    End Sub

    Private Sub CreateDatabase()
        gdbExchanges.ExecuteNonQuery("CREATE TABLE [ExchangeInfo] ([Country] TEXT(50), [Name] TEXT(50), [Description] TEXT(255), [Type] TEXT(50), [Items Traded] TEXT(255), [NumberOfSessions] SHORT, [IndexOfTradeSession] SHORT, [TimeZoneID] SHORT, [Time Zone] TEXT(50))")
        gdbExchanges.ExecuteNonQuery("CREATE TABLE [Exchanges] ([Country] TEXT(50), [Name] TEXT(50), [Session] SHORT, [Name Of Session] TEXT(50), [Start WDay] SHORT, [Start Time] DATETIME, [End WDay] SHORT, [End Time] DATETIME)")
        gdbExchanges.ExecuteNonQuery("CREATE TABLE [Holidays] ([Country] TEXT(50), [Exchange] TEXT(50), [Start Time] DATETIME, [End Time] DATETIME, [Fenvelio] SHORT)")
        Dim asExchanges() As String = {"NYSE|New York Stock Exchange|Stocks", "NASDAQ|NASDAQ Stock Market|Stocks", "AMEX|American Stock Exchange|Stocks, ETFs"}
        For n As Integer = 0 To asExchanges.Length - 1
            Dim asItem() As String = asExchanges(n).Split("|"c)
            Dim oExchange As New CExchange With {.Country = "US", .Name = asItem(0), .Description = asItem(1), .ExchangeType = "Exchange", .ItemsTraded = asItem(2), .TimeZone = enuNSTimeZone.enuTZEastern, .IndexOfTradeSession = CShort(n)}
            For nDay As Integer = FirstDayOfWeek.Monday To FirstDayOfWeek.Friday
                oExchange.AddSession(nDay, 9, 30, nDay, 16, 0, "Regular")
            Next
            oExchange.Save()
        Next
    End Sub

    Public Property DefaultCountry() As String
        Get
            Return msDefaultCountry
        End Get
        Set(ByVal Value As String)
            msDefaultCountry = Value
        End Set
    End Property

    Public Property DefaultExchange() As String
        Get
            Return msDefaultExchange
        End Get
        Set(ByVal Value As String)
            msDefaultExchange = Value
        End Set
    End Property

    Private ReadOnly Property ITradePeriodMgr_DefaultCountry() As String Implements ITradePeriodMgr.DefaultCountry
        Get
            Return msDefaultCountry
        End Get
    End Property

    Private ReadOnly Property ITradePeriodMgr_DefaultExchange() As String Implements ITradePeriodMgr.DefaultExchange
        Get
            Return msDefaultExchange
        End Get
    End Property

    Public Property SymbolsDBCountry() As String
        Get
            Return msSymbolsDBCountry
        End Get
        Set(ByVal Value As String)
            msSymbolsDBCountry = Value
        End Set
    End Property

    ' "country|exchange" of every exchange in the database.
    Public ReadOnly Property ExchangesCountriesList() As List(Of String)
        Get
            Dim colList As New List(Of String)
            Dim rs As Common.DbDataReader = gdbExchanges.GetDataReader("SELECT [Country], [Name] FROM [ExchangeInfo] ORDER BY [Country], [Name]")
            Do While rs.Read
                colList.Add(rs("Country") & "|" & rs("Name"))
            Loop
            rs.Close()
            Return colList
        End Get
    End Property

    Default Public ReadOnly Property DefaultTP(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As INSTradePeriodPC Implements ITradePeriodMgr.DefaultTP
        Get
            Return GetReference(Nothing, msDefaultCountry, msDefaultExchange, nPeriodicity, nCompression, enuNSTimeZone.enuTZInvalid, Nothing)
        End Get
    End Property

    ' The trade period of an exchange (the default one when none is named), Nothing when it has no sessions.
    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nTimeZone As enuNSTimeZone, ByVal oNotify As ITradePeriodNotify) As INSTradePeriodPC Implements ITradePeriodMgr.GetReference
        Dim oTP As CTradePeriodPC = Nothing
        If String.IsNullOrEmpty(sCountry) Then sCountry = msDefaultCountry
        If String.IsNullOrEmpty(sExchange) Then sExchange = msDefaultExchange
        Dim oTradePeriod As CTradePeriod = GetTradePeriod(sCountry, sExchange)
        If oTradePeriod Is Nothing Then Return Nothing
        Dim sKey As String = String.Join("|", sCountry, sExchange, CInt(nPeriodicity), nCompression, CInt(nTimeZone))
        If Not mcolTPPCs.TryGetValue(sKey, oTP) Then
            oTP = New CTradePeriodPC(nTimeZone)
            oTP.Initialize(oTradePeriod, nPeriodicity, nCompression, nPeriodicity, nCompression)
            mcolTPPCs.Add(sKey, oTP)
        End If
        oTP.AddReference(oNotify)
        Return oTP
    End Function

    Friend Function GetTradePeriod(ByVal sCountry As String, ByVal sExchange As String) As CTradePeriod
        Dim oTradePeriod As CTradePeriod = Nothing
        If mcolTradePeriods.TryGetValue(sCountry & "|" & sExchange, oTradePeriod) Then Return oTradePeriod
        Dim oExchange As New CExchange
        If Not oExchange.Load(sCountry, sExchange) OrElse oExchange.SessionCount = 0 Then Return Nothing
        oTradePeriod = New CTradePeriod(oExchange)
        mcolTradePeriods.Add(sCountry & "|" & sExchange, oTradePeriod)
        Return oTradePeriod
    End Function

    Public Function MakeTradeDate(ByVal sCountry As String, ByVal sExchange As String, ByVal dDate As Date, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As Date
        Dim oTP As INSTradePeriodPC = GetReference(Nothing, sCountry, sExchange, nPeriodicity, nCompression, enuNSTimeZone.enuTZInvalid, Nothing)
        If oTP Is Nothing Then Return dDate
        Return oTP.MakeTradeDate(dDate)
    End Function

    Public Sub DoExchangeSettings(ByVal bEditCountryDB As Boolean)
        Using frm As New frmExchangeEdit
            frm.Initialize(Me, bEditCountryDB)
            frm.ShowDialog()
        End Using
    End Sub

    Public Sub DoHolidaySettings()
        Using frm As New frmExchangeHolidayEdit
            frm.Initialize(Me)
            frm.ShowDialog()
        End Using
    End Sub

End Class
