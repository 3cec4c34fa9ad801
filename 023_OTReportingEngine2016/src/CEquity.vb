Option Strict Off
Option Explicit On

Imports System.Reflection
Imports OTUtility2016

' The portfolio simulation: its parameters and methods kept in a profile's INI section, the equity
' curve of each method run over the orders of the parameters' strategy or of all strategies (table "Orders_All Strategies", see
' COrders), and its statistics stored in the results database's table EquityResults for
' LoadEquityResults. A method is named in the INI by its class's full name ("SimulationMethod n"),
' with "SimulationMethod n Enabled" and "SimulationMethod n Parameters" (values split by ";").

Public Class CEquity
    ''' <summary>
    ''' One table holds the results of every test period; SaveEquityResults replaces only the rows
    ''' of the period just run.
    ''' </summary>
    Private Const RESULTS_TABLE As String = "EquityResults"
    Private moDB As dao.Database
    ''' <summary>
    ''' Starts with CEquityParameters' own defaults and is replaced by each LoadEquityParameters
    ''' call; LoadEquityResults reads its test period and starting balance.
    ''' </summary>
    Private moParameters As New CEquityParameters

    ''' <summary>
    ''' The reference is read-only but the contents are not: LoadEquityParameters clears the list
    ''' and fills it with the profile's configured methods.
    ''' </summary>
    Public ReadOnly SimulationMethods As New List(Of CSimulationMethodBase)

    ' Holds the simulation methods the loaded libraries (the plug-ins) offer, until LoadEquityParameters reads a
    ' portfolio's own.
    Public Sub New(ByVal oDB As dao.Database)
        moDB = oDB
        ' Only public, non-abstract subclasses of CSimulationMethodBase with a parameterless
        ' constructor are created, so Activator.CreateInstance can build each one without
        ' arguments.
        For Each t As Type In AppDomain.CurrentDomain.GetAssemblies.SelectMany(AddressOf ExportedTypes).Where(Function(x) x.IsSubclassOf(GetType(CSimulationMethodBase)) AndAlso Not x.IsAbstract AndAlso x.GetConstructor(Type.EmptyTypes) IsNot Nothing)
            SimulationMethods.Add(Activator.CreateInstance(t))
        Next
    End Sub

    Private Shared Function ExportedTypes(ByVal oAssembly As Assembly) As Type()
        Try
            ' Dynamic assemblies cannot list exported types, so they count as having none, and an
            ' assembly whose types fail to load is skipped the same way rather than stopping the
            ' scan.
            Return If(oAssembly.IsDynamic, Type.EmptyTypes, oAssembly.GetExportedTypes)
        Catch ex As Exception
            Return Type.EmptyTypes
        End Try
    End Function

    Private Shared Function IniFields(ByVal t As Type) As IEnumerable(Of FieldInfo)
        ' Only public fields of primitive, enum, String or Date type go to the INI, so object
        ' fields of the parameters are neither read nor written.
        Return t.GetFields.Where(Function(f) f.FieldType.IsPrimitive OrElse f.FieldType.IsEnum OrElse f.FieldType Is GetType(String) OrElse f.FieldType Is GetType(Date))
    End Function

    ' Reads the parameters and the methods (also into dtMethods: Method, Enabled, Parameters).
    Public Function LoadEquityParameters(ByVal oIni As CIni, ByVal sSection As String, ByRef dtMethods As DataTable) As CEquityParameters
        Dim oParams As New CEquityParameters
        For Each f As FieldInfo In IniFields(GetType(CEquityParameters))
            ' Each field's current value is passed as the default, so a key missing from the
            ' section leaves the initial value of CEquityParameters in place; a Nothing value
            ' defaults to "".
            f.SetValue(oParams, oIni.LoadData(sSection, f.Name, If(f.GetValue(oParams), "")))
        Next
        dtMethods = New DataTable("SimulationMethods")
        dtMethods.Columns.Add("Method", GetType(String))
        dtMethods.Columns.Add("Enabled", GetType(Boolean))
        dtMethods.Columns.Add("Parameters", GetType(String))
        SimulationMethods.Clear()
        For n As Integer = 0 To CInt(oIni.LoadData(sSection, "NumSimulationMethods", 0)) - 1
            Dim sKey As String = "SimulationMethod " & n
            Dim sType As String = oIni.LoadData(sSection, sKey, "")
            Dim bEnabled As Boolean = oIni.LoadData(sSection, sKey & " Enabled", True)
            Dim sParams As String = oIni.LoadData(sSection, sKey & " Parameters", "")
            ' The row is added before the type is resolved, so a method whose class cannot be
            ' found is still kept in dtMethods and written back by SaveEquityParameters.
            dtMethods.Rows.Add(sType, bEnabled, sParams)
            ' The class name is looked up case-insensitively in every loaded assembly, and the
            ' first match is used.
            Dim t As Type = AppDomain.CurrentDomain.GetAssemblies.Select(Function(a) a.GetType(sType, False, True)).FirstOrDefault(Function(x) x IsNot Nothing)
            If t Is Nothing OrElse Not GetType(CSimulationMethodBase).IsAssignableFrom(t) Then Continue For
            Dim oMethod As CSimulationMethodBase = Activator.CreateInstance(t)
            oMethod.Enabled = bEnabled
            ' A method that leaves its name blank is shown under its class's short name, which is
            ' also the name its results are stored and matched by.
            If oMethod.Name = "" Then oMethod.Name = t.Name
            ' Empty entries are dropped, so "14;;2.5" gives two values: 14 and 2.5.
            Dim asValues() As String = sParams.Split(New Char() {";"c}, StringSplitOptions.RemoveEmptyEntries)
            ' Values past NumParameters are ignored, and parameters with no value keep the
            ' method's own defaults; Val reads the leading number, so a non-numeric entry becomes
            ' 0.
            For k As Integer = 0 To Math.Min(asValues.Length, oMethod.NumParameters) - 1
                oMethod.ParameterValue(k) = Val(asValues(k))
            Next
            SimulationMethods.Add(oMethod)
        Next
        moParameters = oParams
        Return oParams
    End Function

    Public Sub SaveEquityParameters(ByVal oIni As CIni, ByVal sSection As String, ByVal oParams As CEquityParameters, ByVal dtMethods As DataTable)
        For Each f As FieldInfo In IniFields(GetType(CEquityParameters))
            oIni.SaveData(sSection, f.Name, If(f.GetValue(oParams), ""))
        Next
        ' Without a methods table only the parameters are written, and the existing method keys
        ' are left as they were.
        If dtMethods Is Nothing Then Exit Sub
        oIni.SaveData(sSection, "NumSimulationMethods", dtMethods.Rows.Count)
        For n As Integer = 0 To dtMethods.Rows.Count - 1
            oIni.SaveData(sSection, "SimulationMethod " & n, dtMethods.Rows(n)("Method"))
            oIni.SaveData(sSection, "SimulationMethod " & n & " Enabled", dtMethods.Rows(n)("Enabled"))
            oIni.SaveData(sSection, "SimulationMethod " & n & " Parameters", dtMethods.Rows(n)("Parameters"))
        Next
    End Sub

    Private Function InTest(ByVal o As COrderData, ByVal p As CEquityParameters) As Boolean
        ' A back test takes entries from the start date to the end date, both included. A forward
        ' test takes entries strictly after the back test's end. Any other period takes both. A
        ' forward-test end of Date.MinValue means no upper limit.
        Select Case p.nTestPeriod
            Case enuSimulationPeriod.enuBackTest : Return o.dEntryDate >= p.dBTStartDate AndAlso o.dEntryDate <= p.dBTEndDate
            Case enuSimulationPeriod.enuForwardTest : Return o.dEntryDate > p.dBTEndDate AndAlso (p.dFTEndDate = Date.MinValue OrElse o.dEntryDate <= p.dFTEndDate)
            Case Else : Return o.dEntryDate >= p.dBTStartDate AndAlso (p.dFTEndDate = Date.MinValue OrElse o.dEntryDate <= p.dFTEndDate)
        End Select
    End Function

    ' Runs every enabled method over the test period's trades, in entry order, from the starting
    ' balance; each method sizes the trade (shares, or dollars bought at the entry price) on the
    ' equity of the trades closed by then, and its result counts at its exit. Where no data of the
    ' symbol can be had the trade keeps its own quantity. Fills aoStats by method.
    Public Function CalculateEquityCurve(ByVal oParams As CEquityParameters, ByVal oDPManager As IOTDPMgr, ByVal oTradePeriod As INSTradePeriodPC, ByVal oSignalWatch As IOTSignalWatch,
                                         ByVal aoCalcs As Object, ByVal oProgress As Object, ByRef aoStats() As CEquityStatistics, ByVal bSilent As Boolean) As Boolean
        Dim oOrders As New COrders(moDB)
        ' An empty strategy reads the combined order table; orders are filtered by symbol only
        ' when the source is a single symbol.
        oOrders.InitializeDB(If(String.IsNullOrEmpty(oParams.sStrategy), "All Strategies", oParams.sStrategy), IIf(oParams.nTradeSource = enuSymbolSource.enuSymbol, oParams.sSymbol, ""))
        oOrders.LoadOrders(oParams.nPeriodicity, oParams.nCompression)
        ' List membership is checked only when a data-provider manager is given; OrderBy is
        ' stable, so trades entered on the same date keep their loaded order.
        Dim aoTrades() As COrderData = If(oOrders.OrderData, New COrderData() {}).Where(Function(o) InTest(o, oParams) AndAlso
            (oParams.nTradeSource <> enuSymbolSource.enuSymbolList OrElse oDPManager Is Nothing OrElse oDPManager.InList(oParams.sList, o.sSymbol, "", "", -1))).OrderBy(Function(o) o.dEntryDate).ToArray
        ' Every method gets a statistics slot with its name, so a disabled method is still saved,
        ' with zero statistics.
        ReDim aoStats(SimulationMethods.Count - 1)
        For i As Integer = 0 To SimulationMethods.Count - 1
            aoStats(i) = New CEquityStatistics With {.sMethodName = SimulationMethods(i).Name, .moEquityParameters = oParams}
            If SimulationMethods(i).Enabled Then RunMethod(SimulationMethods(i), oParams, oDPManager, aoTrades, aoStats(i))
        Next
        ' Results are written even when no trade passed the filters, replacing the period's
        ' earlier rows.
        SaveEquityResults(oParams.nTestPeriod, aoStats)
        Return True
    End Function

    Private Sub RunMethod(ByVal oMethod As CSimulationMethodBase, ByVal oParams As CEquityParameters, ByVal oDPManager As IOTDPMgr, ByVal aoTrades() As COrderData, ByVal oStats As CEquityStatistics)
        Dim oRun As New CEquityRunDetails With {.dCurrentEquity = oParams.dblStartingBalance}
        Dim dPeak As Double = oRun.dCurrentEquity, dWin, dLoss As Double, nWins, nLosses As Integer
        Dim adGains As New List(Of Double), dDays As Double
        ' The entry dates of all trades, in order, are given to each CalculateInvestment call
        ' alongside the current one.
        Dim aoAll() As CEquityOrder = aoTrades.Select(Function(o) New CEquityOrder With {.dDate = o.dEntryDate}).ToArray
        Dim aoOpen As New List(Of Tuple(Of Date, Double))
        ' The loop runs one step past the last trade; that step uses Date.MaxValue, which closes
        ' every trade still open.
        For n As Integer = 0 To aoTrades.Length
            ' the trades closed by this entry (all after the last) move the equity, in exit order
            Dim dNow As Date = If(n < aoTrades.Length, aoTrades(n).dEntryDate, Date.MaxValue)
            For Each t As Tuple(Of Date, Double) In aoOpen.Where(Function(x) x.Item1 <= dNow).OrderBy(Function(x) x.Item1).ToArray
                Dim dGain As Double = t.Item2
                ' The gain is recorded as a fraction of the equity before it is added. For
                ' example, 500 on 10000 gives 0.05. It is skipped when the equity is zero.
                If oRun.dCurrentEquity <> 0 Then adGains.Add(dGain / oRun.dCurrentEquity)
                oRun.dCurrentEquity += dGain
                dPeak = Math.Max(dPeak, oRun.dCurrentEquity)
                ' With a peak of 10000 and equity of 9000, the drawdown is 0.1, and the largest
                ' seen is kept.
                If dPeak > 0 Then oStats.fMaxDrawDownPercent = Math.Max(oStats.fMaxDrawDownPercent, (dPeak - oRun.dCurrentEquity) / dPeak)
                ' A gain of exactly zero counts as a loss.
                If dGain > 0 Then nWins += 1 : dWin += dGain Else nLosses += 1 : dLoss += dGain
            Next
            ' Trades closed here are removed so they cannot be added to the equity again at a
            ' later entry.
            aoOpen.RemoveAll(Function(x) x.Item1 <= dNow)
            If n = aoTrades.Length Then Exit For
            Dim o As COrderData = aoTrades(n)
            Dim dQty As Double = o.dblQuantity
            Dim tSym As tSymbol
            Dim oDP As CNSDPBase = Nothing
            ' Sizing is based on the symbol's data at the base periodicity; without a manager or
            ' data, the trade keeps its recorded quantity.
            If oDPManager IsNot Nothing Then oDP = TryCast(oDPManager.GetDPEx(o.sSymbol, "", "", goProfile.SymbolTypeEnum, tSym, oParams.nBasePeriodicity, oParams.nBaseCompression, False), CNSDPBase)
            If oDP IsNot Nothing Then
                dQty = oMethod.CalculateInvestment(oDP, oParams, oRun, New CEquityOrder() {New CEquityOrder With {.dDate = o.dEntryDate}}, 0, aoAll)
                ' A method that sizes in dollars is converted to shares at the entry price; for
                ' example, 5000 at 50 gives 100 shares.
                If oMethod.PositionUnit = enuPositionUnit.enuDollars AndAlso o.dblEntryPrice <> 0 Then dQty /= o.dblEntryPrice
            End If
            ' A trade given no quantity is skipped entirely: it adds no result, no win or loss,
            ' and no days.
            If dQty <= 0 Then Continue For
            ' A long trade entered at 10 and exited at 12 with 100 shares and commission 5 gains
            ' 195. The same trade as a short gains -205. The result is held until its exit date.
            aoOpen.Add(New Tuple(Of Date, Double)(o.dExitDate, IIf(o.nTradeType = enuTradeTypes.enuShorts, -1, 1) * (o.dblExitPrice - o.dblEntryPrice) * dQty - o.dblCommission))
            dDays += o.DaysInTrade
        Next
        With oStats
            .nNumberOfTrades = nWins + nLosses
            ' With no trades taken, every statistic except the name stays zero.
            If .nNumberOfTrades = 0 Then Exit Sub
            .dblNetProfit = oRun.dCurrentEquity - oParams.dblStartingBalance
            .dblHR = nWins / .nNumberOfTrades
            ' The win/loss ratio takes the same value as the hit rate.
            .fWinLossRatio = .dblHR
            If nWins > 0 Then .dblAvgWinDollar = dWin / nWins
            If nLosses > 0 Then .dblAveLossDollar = dLoss / nLosses
            If oParams.dblStartingBalance <> 0 Then .fROI = .dblNetProfit / oParams.dblStartingBalance
            .fAvgDaysInTrade = dDays / .nNumberOfTrades
            If adGains.Count > 0 Then
                .fAvgGainPercent = adGains.Average
                .fWorstTrade = adGains.Min
                ' This is the population deviation of the per-trade fractions, dividing by their
                ' count.
                .fGainStandardDeviation = Math.Sqrt(adGains.Sum(Function(d) (d - adGains.Average) ^ 2) / adGains.Count)
            End If
            .fWorstDrawdown = .fMaxDrawDownPercent
            ' An ROI of 0.2 with a maximum drawdown of 0.1 gives a ratio of 2.
            If .fMaxDrawDownPercent <> 0 Then .fReturnDrawdownRatio = .fROI / .fMaxDrawDownPercent
            ' For example, 3000 of wins against -1500 of losses gives a profit factor of 2.
            If dLoss <> 0 Then .fProfitFactor = dWin / Math.Abs(dLoss)
        End With
    End Sub

    Private Shared Function StatFields() As IEnumerable(Of FieldInfo)
        ' Only primitive fields are stored, each as a DOUBLE column; the name is written
        ' separately and the parameters are not saved.
        Return GetType(CEquityStatistics).GetFields.Where(Function(f) f.FieldType.IsPrimitive)
    End Function

    Private Sub SaveEquityResults(ByVal nTestPeriod As enuSimulationPeriod, ByVal aoStats() As CEquityStatistics)
        ' The table is created with one column per statistics field, so the names of those fields
        ' must match the columns of an existing table.
        If Not COrders.TableExists(moDB, RESULTS_TABLE) Then moDB.Execute("CREATE TABLE [" & RESULTS_TABLE & "] ([TestPeriod] SHORT, [Method] TEXT(255), " & String.Join(", ", StatFields.Select(Function(f) "[" & f.Name & "] DOUBLE")) & ")")
        Dim rs As dao.Recordset = moDB.OpenRecordset(RESULTS_TABLE, dao.RecordsetTypeEnum.dbOpenTable)
        Do While Not rs.EOF
            ' Only rows of the same test period are deleted, so back and forward results can sit
            ' side by side.
            If CInt(rs.Fields("TestPeriod").Value) = nTestPeriod Then rs.Delete()
            rs.MoveNext()
        Loop
        For Each oStats As CEquityStatistics In aoStats
            rs.AddNew()
            rs.Fields("TestPeriod").Value = CInt(nTestPeriod)
            rs.Fields("Method").Value = oStats.sMethodName
            For Each f As FieldInfo In StatFields()
                ' Every value is stored as a Double; LoadEquityResults converts it back to the
                ' field's type.
                rs.Fields(f.Name).Value = CDbl(f.GetValue(oStats))
            Next
            rs.Update()
        Next
        rs.Close()
    End Sub

    ' The last run's statistics of each of aoMethods, by position, for the loaded parameters' test
    ' period; returns how many methods have results.
    Public Function LoadEquityResults(ByVal oDB As dao.Database, ByVal aoMethods As List(Of CSimulationMethodBase), ByRef aoPlots() As CEquityRunDetails, ByRef aoData() As CEquityStatistics) As Integer
        Dim nCount As Integer
        ReDim aoPlots(aoMethods.Count - 1)
        ReDim aoData(aoMethods.Count - 1)
        ' With no table, both arrays are still sized to the methods but hold only Nothing.
        If Not COrders.TableExists(oDB, RESULTS_TABLE) Then Return 0
        Dim rs As dao.Recordset = oDB.OpenRecordset(RESULTS_TABLE, dao.RecordsetTypeEnum.dbOpenSnapshot)
        Do While Not rs.EOF
            ' Rows are matched to methods by name, ignoring case, and a name not in the list gives
            ' -1.
            Dim n As Integer = aoMethods.FindIndex(Function(m) StrComp(m.Name, rs.Fields("Method").Value, CompareMethod.Text) = 0)
            ' The aoData(n) check means only the first row found for a method in the period is
            ' used.
            If CInt(rs.Fields("TestPeriod").Value) = moParameters.nTestPeriod AndAlso n >= 0 AndAlso aoData(n) Is Nothing Then
                aoData(n) = New CEquityStatistics With {.sMethodName = aoMethods(n).Name, .moEquityParameters = moParameters}
                For Each f As FieldInfo In StatFields()
                    f.SetValue(aoData(n), Convert.ChangeType(rs.Fields(f.Name).Value, f.FieldType))
                Next
                ' Only the final equity is rebuilt, as the starting balance plus net profit; the
                ' run's step-by-step path is not stored.
                aoPlots(n) = New CEquityRunDetails With {.dCurrentEquity = moParameters.dblStartingBalance + aoData(n).dblNetProfit}
                nCount += 1
            End If
            rs.MoveNext()
        Loop
        rs.Close()
        Return nCount
    End Function
End Class
