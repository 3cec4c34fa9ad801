Option Explicit On

' The profile's DSS settings: whether DSS is on, whether in-trade signals count, the signal rank
' used, and the market filters switched on (in order) with the priority of every filter.
<ComClass(CProfileDSSSettingsClassID, CProfileDSSSettingsInterfaceID)>
Public Class CProfileDSSSettings

    Private Const SECTION As String = "DSS"

    Public Property DSSActivated As Boolean
    Public Property CountInTradeSignals As Boolean
    Public Property SignalRank As String = String.Empty
    ''' <summary>
    ''' Enabled filters, kept in the order they were saved or set; MarketFilterEnabled only checks
    ''' membership, so the order is there for callers who read the list.
    ''' </summary>
    Private mcolMarketFilters As New List(Of String)
    ''' <summary>
    ''' Priorities are keyed case-insensitively and kept apart from the enabled list, so a filter
    ''' can hold a priority while switched off.
    ''' </summary>
    Private mcolPriorities As New Dictionary(Of String, Integer)(StringComparer.OrdinalIgnoreCase)

    Public ReadOnly Property MarketFilters() As List(Of String)
        Get
            ' Hands out the live list, so a caller who changes it changes these settings and what
            ' SaveSettings writes.
            Return mcolMarketFilters
        End Get
    End Property

    Public Sub SetMarketFilters(ByVal colFilters As List(Of String))
        ' Copies the caller's list, so later changes to that list do not reach these settings.
        mcolMarketFilters = New List(Of String)(colFilters)
    End Sub

    Public Function MarketFilterEnabled(ByVal sName As String) As Boolean
        Return mcolMarketFilters.Exists(Function(s) String.Compare(s, sName, True) = 0)
    End Function

    Public Sub SetMarketFilterPriority(ByVal sName As String, ByVal nPriority As Integer)
        mcolPriorities(sName) = nPriority
    End Sub

    ' Int32.MaxValue for a filter that has no priority yet.
    Public Function GetMarketFilterPriority(ByVal sName As String) As Integer
        Dim nPriority As Integer
        Return If(mcolPriorities.TryGetValue(sName, nPriority), nPriority, Int32.MaxValue)
    End Function

    Friend Sub LoadSettings(ByVal oIni As CIni)
        DSSActivated = oIni.LoadData(SECTION, "Activated", False)
        CountInTradeSignals = oIni.LoadData(SECTION, "CountInTradeSignals", False)
        SignalRank = oIni.LoadData(SECTION, "SignalRank", "")
        Dim sFilters As String = oIni.LoadData(SECTION, "MarketFilters", "")
        ' Stored as one "|"-joined string; "A||B|" gives A and B, since empty entries are dropped.
        mcolMarketFilters = New List(Of String)(sFilters.Split({"|"c}, StringSplitOptions.RemoveEmptyEntries))
        mcolPriorities.Clear()
        For Each sPair As String In oIni.LoadData(SECTION, "MarketFilterPriorities", "").Split({"|"c}, StringSplitOptions.RemoveEmptyEntries)
            ' LastIndexOf splits at the final "=", so "Trend=2" gives Trend and 2, and a name
            ' holding "=" keeps it.
            Dim nPos As Integer = sPair.LastIndexOf("="c)
            mcolPriorities(sPair.Substring(0, nPos)) = CInt(sPair.Substring(nPos + 1))
        Next
    End Sub

    Public Sub SaveSettings(ByVal oIni As CIni)
        oIni.SaveData(SECTION, "Activated", DSSActivated)
        oIni.SaveData(SECTION, "CountInTradeSignals", CountInTradeSignals)
        oIni.SaveData(SECTION, "SignalRank", SignalRank)
        oIni.SaveData(SECTION, "MarketFilters", String.Join("|", mcolMarketFilters))
        ' Written as "Name=priority" pairs joined by "|", the form LoadSettings splits back.
        oIni.SaveData(SECTION, "MarketFilterPriorities", String.Join("|", mcolPriorities.Select(Function(kv) kv.Key & "=" & kv.Value)))
    End Sub

End Class
