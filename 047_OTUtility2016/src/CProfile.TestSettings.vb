Option Explicit On

Imports DrasaDex

' The profile's test (backtest/forward test) and group trader settings, kept in the profile's
' settings table, and what the analysis derives from them.
Partial Public Class CProfile

    Private Const INI_SECT_TEST As String = "Test Settings"
    Private Const INI_SECT_GROUP_TRADER As String = "Group Trader"

    Private mtTestSettings As TypeAnalyzeSettings
    Private mbTestSettingsLoaded As Boolean

    ' Reads each plain field of the structure from the section; a missing item keeps the value it has.
    ' (The box is a ValueType: VB copies a boxed structure held in an Object at each use.)
    Private Function LoadFields(Of T As Structure)(ByVal sSection As String, ByVal tDefaults As T) As T
        Dim oBox As ValueType = tDefaults
        For Each oField As Reflection.FieldInfo In GetType(T).GetFields
            Dim tField As Type = oField.FieldType
            If tField.IsPrimitive OrElse tField.IsEnum OrElse tField Is GetType(String) OrElse tField Is GetType(Date) Then
                oField.SetValue(oBox, moIni.LoadData(sSection, oField.Name, If(oField.GetValue(oBox), "")))
            End If
        Next
        Return CType(oBox, T)
    End Function

    ' Reads the profile's test settings again (after another profile was opened or they were edited).
    Public Sub LoadTestSettings()
        Initialize()
        mtTestSettings = LoadFields(INI_SECT_TEST, New TypeAnalyzeSettings With {.bFloatingBacktest = True, .nLenBT = 500, .nLenFT = 0, .bFloatingForwadTest = True, _
            .bOptimizeAsNeeded = True, .dBTFixedStartDate = DateAdd(DateInterval.Year, -2, Today), .dBTFixedEndDate = Today})
        mbTestSettingsLoaded = True
    End Sub

    Private Function AnalyzeMarketDate() As Date
        If goGlobals IsNot Nothing Then Return goGlobals.OT_Now
        Return If(FixedMarketDate, MarketDate, Now)
    End Function

    ' End of a floating backtest as of dDate: the trade date of dDate, less the forward test's bars.
    Public Function MakeBTDate(ByVal oTP As INSTradePeriodPC, ByVal dDate As Date) As Date
        If Not mbTestSettingsLoaded Then LoadTestSettings()
        If oTP Is Nothing Then Return DateAdd(DateInterval.Day, -mtTestSettings.nLenFT, dDate.Date)
        Dim dTrade As Date = oTP.MakeTradeDate(dDate)
        Return If(mtTestSettings.nLenFT > 0, oTP.DateBarsAfter(dTrade, -mtTestSettings.nLenFT), dTrade)
    End Function

    ' The settings an analysis of the period runs with: the test settings, the market date and the
    ' backtest/forward test dates (floating ones counted on oTP's bars).
    Public Sub GetAnalyzeSettings(ByVal oTP As INSTradePeriodPC, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings)
        If Not mbTestSettingsLoaded Then LoadTestSettings()
        tSettings = mtTestSettings
        tSettings.bFixedMarketDate = FixedMarketDate
        tSettings.dMarketDate = AnalyzeMarketDate()
        tSettings.nUpdatePeriodicity = nPeriodicity
        tSettings.nUpdateCompression = nCompression
        tSettings.bDSSEnabled = ProcessDSS
        If tSettings.bFloatingBacktest Then
            tSettings.dBTEndDate = MakeBTDate(oTP, tSettings.dMarketDate)
        Else
            tSettings.dBTEndDate = tSettings.dBTFixedEndDate
        End If
        If tSettings.bFloatingForwadTest Then
            tSettings.dFTStartDate = tSettings.dBTEndDate
            tSettings.dFTEndDate = tSettings.dMarketDate
        Else
            tSettings.dFTStartDate = tSettings.dFTFixedStartDate
            tSettings.dFTEndDate = tSettings.dFTFixedEndDate
        End If
        tSettings.dStatsDate = tSettings.dFTEndDate
    End Sub

    ' Group trader settings; ETF symbols have their own set.
    Public Sub LoadGroupTraderSettings(ByVal bETF As Boolean, ByRef tSettings As TypeGroupTraderSettings)
        Initialize()
        tSettings = LoadFields(INI_SECT_GROUP_TRADER & If(bETF, " ETF", ""), New TypeGroupTraderSettings With {.sSortField = "", .sCalcField = "", .nChartsPlotted = 5, .nTopCharts = 5, .nLoopBack = 1, .fPercentage = 50})
    End Sub

    ' The symbols of a list of the profile: the focus list for "", else the symbols of the
    ' dynamic scan list, with country, exchange and type from the focus list where it holds them.
    Public Function GetProfileListSymbols(ByVal sList As String, ByRef atSymbols() As tSymbol) As Integer
        Dim colSymbols As New List(Of tSymbol), colFL As New Dictionary(Of String, tSymbol)(StringComparer.OrdinalIgnoreCase)
        Initialize()
        Dim rs As dao.Recordset = goGlobals.gdbProfile.OpenRecordset("SELECT [Symbol], [Country], [ExchangeName], [Type] FROM [FocusList]")
        Do While Not rs.EOF
            Dim t As New tSymbol With {.sSymbol = CStr(rs.Fields("Symbol").Value), .sDisplaySymbol = CStr(rs.Fields("Symbol").Value), _
                .sCountry = If(IsDBNull(rs.Fields("Country").Value), "", CStr(rs.Fields("Country").Value)), _
                .sExchange = If(IsDBNull(rs.Fields("ExchangeName").Value), "", CStr(rs.Fields("ExchangeName").Value)), .nSymbolType = CInt(rs.Fields("Type").Value)}
            colFL(t.sSymbol) = t
            If sList = "" Then colSymbols.Add(t)
            rs.MoveNext()
        Loop
        rs.Close()
        If sList <> "" Then
            For Each colDay As HashSet(Of String) In LoadDynamicScanSymbols(sList).Values
                For Each sSymbol As String In colDay
                    If Not colSymbols.Exists(Function(t) String.Compare(t.sSymbol, sSymbol, True) = 0) Then
                        Dim t As tSymbol
                        If Not colFL.TryGetValue(sSymbol, t) Then t = New tSymbol With {.sSymbol = sSymbol, .sDisplaySymbol = sSymbol, .sCountry = "", .sExchange = "", .nSymbolType = mnSymbolType}
                        colSymbols.Add(t)
                    End If
                Next
            Next
        End If
        atSymbols = colSymbols.ToArray()
        Return colSymbols.Count
    End Function

    ' An update query (built anew, as the strategies change) that writes each strategy's masked signal ([par<strategy>]) into its
    ' column of the symbol's focus list row, for the strategies the period analyses; Nothing when
    ' the focus list has no column for any of them.
    <CLSCompliant(False)>
    Public Function Get_MasterStrategyQuery(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oSignals As Object, ByVal bDSS As Boolean) As dao.QueryDef
        Dim sTable As String = "FocusList" & If(bDSS, "-DSS", "")
        Dim colParams As New List(Of String), colSets As New List(Of String)
        Dim oTable As dao.TableDef = goGlobals.gdbProfile.TableDefs(sTable)
        For i As Integer = 0 To goVote.NumStrategies - 1
            Dim sStrategy As String = goVote.Strategy(i)
            If Not goVote.IsServerStrategy(sStrategy) AndAlso goVote.IsTimeFrameEnabledForStrategy(sStrategy, nPeriodicity, nCompression) Then
                colParams.Add("[par" & sStrategy & "] LONG")
                If DAOFieldExists(oTable, sStrategy) Then colSets.Add("[" & sStrategy & "] = [par" & sStrategy & "]")
            End If
        Next
        If colSets.Count = 0 Then Return Nothing
        Return goGlobals.gdbProfile.CreateQueryDef("", "PARAMETERS " & String.Join(", ", colParams) & ", [parSYMBOL] TEXT(255), [parCOUNTRY] TEXT(255), [parEXCHANGE] TEXT(255), [parSYMBOLTYPE] LONG; " & _
            "UPDATE [" & sTable & "] SET " & String.Join(", ", colSets) & " WHERE Symbol = [parSYMBOL] AND Country = [parCOUNTRY] AND ExchangeName = [parEXCHANGE] AND Type = [parSYMBOLTYPE]")
    End Function

End Class
