Option Explicit On

Imports System.IO

' The voted signals of a strategy set on one symbol (see INSVotingSignals); the children hold each
' strategy's own. Orders are saved to the results database's Orders_<strategy> table when Database is set.
Public Class CVotingSignalsBase
    Inherits CVoteLineBase
    Implements INSVotingSignals

    ''' <summary>
    ''' The vote line, statistics and orders of one periodicity and compression; anSignals and
    ''' anRecs are parallel and start empty, never Nothing, so their Length can be read before
    ''' anything is set.
    ''' </summary>
    Private Class CPeriodSignals
        Public nNumRecs As Integer
        Public anSignals() As Integer = New Integer() {}
        Public anRecs() As Integer = New Integer() {}
        Public tStats As TSTATS
        Public colOrders As New List(Of COrderStrategy)
    End Class

    ''' <summary>
    ''' Keyed by the periodicity's numeric value and the compression joined by an underscore: a
    ''' value of 3 with compression 5 gives "3_5".
    ''' </summary>
    Private mcolPeriods As New Dictionary(Of String, CPeriodSignals)
    ''' <summary>
    ''' Direct children only; GetSignals and NumChildSignals do not go past this level.
    ''' </summary>
    Private mcolChildren As New List(Of CVotingSignalsBase)

    Public Property Name As String = ""
    Public Property SymbolType As enuSymbolType
    Public Property Symbol As String = ""
    Public Property Country As String = ""
    Public Property Exchange As String = ""
    ''' <summary>
    ''' While this is Nothing, SaveOrders does nothing.
    ''' </summary>
    Public Property Database As dao.Database

    Public Sub SetSymbol(ByVal sSymbol As String)
        Symbol = sSymbol
    End Sub

    Public Sub SetCountry(ByVal sCountry As String)
        Country = sCountry
    End Sub

    Public Sub SetExchange(ByVal sExchange As String)
        Exchange = sExchange
    End Sub

    Public Sub SetSymbolType(ByVal nSymbolType As enuSymbolType)
        SymbolType = nSymbolType
    End Sub

    ''' <summary>
    ''' Creates and stores an empty entry on first use, so even a read such as VotedStatistics for
    ''' an unknown period adds it, and ToBinary then writes it.
    ''' </summary>
    Private Function PeriodSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short) As CPeriodSignals
        Dim sKey As String = CInt(nPeriodicity) & "_" & nCompression
        Dim o As CPeriodSignals = Nothing
        If Not mcolPeriods.TryGetValue(sKey, o) Then
            o = New CPeriodSignals
            mcolPeriods.Add(sKey, o)
        End If
        Return o
    End Function

    ''' <summary>
    ''' The set's name doubles as its identifier.
    ''' </summary>
    Public ReadOnly Property UniqueId() As String Implements INSVotingSignals.UniqueId
        Get
            Return Name
        End Get
    End Property

    Public Sub AddChild(ByVal oChild As CVotingSignalsBase)
        mcolChildren.Add(oChild)
    End Sub

    Public ReadOnly Property NumChildSignals() As Integer Implements INSVotingSignals.NumChildSignals
        Get
            Return mcolChildren.Count
        End Get
    End Property

    Public ReadOnly Property ChildSignals(ByVal nIndex As Integer) As INSVotingSignals Implements INSVotingSignals.ChildSignals
        Get
            Return mcolChildren(nIndex)
        End Get
    End Property

    ' The set of strategy sStrategy: this one when it is its name, else the child of that name.
    Public Function GetSignals(ByVal sStrategy As String) As INSVotingSignals Implements INSVotingSignals.GetSignals
        ' Names are compared without case; this set's own name wins over a child of the same name,
        ' then the first matching child, and Nothing comes back when none match.
        If StrComp(sStrategy, Name, CompareMethod.Text) = 0 Then Return Me
        For Each oChild As CVotingSignalsBase In mcolChildren
            If StrComp(sStrategy, oChild.Name, CompareMethod.Text) = 0 Then Return oChild
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Same lookup as GetSignals.
    ''' </summary>
    Public Function GetStrategySignals(ByVal sStrategy As String) As INSVotingSignals Implements INSVotingSignals.GetStrategySignals
        Return GetSignals(sStrategy)
    End Function

    Public Sub VotedStatistics(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tStats As TSTATS) Implements INSVotingSignals.VotedStatistics
        ' An unknown period gives the stats of a freshly created, empty entry.
        tStats = PeriodSignals(nPeriodicity, nCompression).tStats
    End Sub

    Public Sub SetVotedStatistics(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tStats As TSTATS) Implements INSVotingSignals.SetVotedStatistics
        PeriodSignals(nPeriodicity, nCompression).tStats = tStats
    End Sub

    ' The signals of the vote line and the bars they fall on, oldest first; returns their number.
    Public Function VotedSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef alSignal() As Integer, ByRef alIndex() As Integer) As Integer Implements INSVotingSignals.VotedSignals
        Dim o As CPeriodSignals = PeriodSignals(nPeriodicity, nCompression)
        ' Clone hands back copies, so the caller can change the arrays without touching the stored
        ' vote line.
        alSignal = CType(o.anSignals.Clone(), Integer())
        alIndex = CType(o.anRecs.Clone(), Integer())
        Return o.anSignals.Length
    End Function

    Public Sub SetVoteLine(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nNumRecs As Integer, ByVal nSignalCount As Integer, ByVal anSignals() As Integer, ByVal anRecs() As Short, ByVal anSignalIndexes() As Integer, ByVal anTimeFrames() As Short) Implements INSVotingSignals.SetVoteLine
        Dim o As CPeriodSignals = PeriodSignals(nPeriodicity, nCompression)
        o.nNumRecs = nNumRecs
        ' ReDim to nSignalCount - 1 replaces the old line; a count of zero gives empty arrays, and
        ' both input arrays need at least nSignalCount entries.
        ReDim o.anSignals(nSignalCount - 1)
        ReDim o.anRecs(nSignalCount - 1)
        For i As Integer = 0 To nSignalCount - 1
            o.anSignals(i) = anSignals(i)
            ' The bars come in as Short and are kept as Integer.
            o.anRecs(i) = anRecs(i)
        Next
    End Sub

    ' Adds a signal at bar nRec to the vote line (bars in order).
    Public Sub AddVotedSignal(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nSignal As Integer, ByVal nRec As Integer)
        Dim o As CPeriodSignals = PeriodSignals(nPeriodicity, nCompression)
        ' Appended without sorting, so callers must add signals in bar order for SignalStatistics'
        ' backward search to work; each call builds new arrays.
        o.anSignals = o.anSignals.Concat({nSignal}).ToArray()
        o.anRecs = o.anRecs.Concat({nRec}).ToArray()
        ' The bar count grows to cover the new bar: a signal at bar 99 makes it at least 100.
        o.nNumRecs = Math.Max(o.nNumRecs, nRec + 1)
    End Sub

    ' The voted statistics as of dDate: the signal in force on that date and the bars since it.
    Public Sub SignalStatistics(ByVal oDP As CNSDPBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal dDate As Date, ByVal bAllStrategies As Boolean, ByRef tStats As TSTATS) Implements INSVotingSignals.SignalStatistics
        Dim o As CPeriodSignals = PeriodSignals(nPeriodicity, nCompression)
        tStats = o.tStats
        ' Cleared first, so a date with no signal before it reports 0 rather than the stored
        ' values.
        tStats.sig = 0 : tStats.DaysInSig = 0
        Dim nRec As Integer = oDP.NumRec - 1
        ' Steps back from the last bar to the latest bar dated on or before dDate; with every bar
        ' later than dDate it ends at -1 and no signal is found.
        Do While nRec >= 0 AndAlso oDP.Date(nRec) > dDate : nRec -= 1 : Loop
        ' The latest signal at or before that bar: with signals at bars 10 and 40 and nRec 55, the
        ' one at 40 is used and DaysInSig is 15.
        For i As Integer = o.anRecs.Length - 1 To 0 Step -1
            If o.anRecs(i) <= nRec Then
                tStats.sig = o.anSignals(i)
                tStats.DaysInSig = nRec - o.anRecs(i)
                Exit For
            End If
        Next
    End Sub

    Public Sub AddOrder(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oOrder As COrderStrategy)
        PeriodSignals(nPeriodicity, nCompression).colOrders.Add(oOrder)
    End Sub

    Public Function GetOrders(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef aoOrders() As COrderStrategy) As Integer
        ' ToArray returns a new array, but it holds the same order objects as the list.
        aoOrders = PeriodSignals(nPeriodicity, nCompression).colOrders.ToArray()
        Return aoOrders.Length
    End Function

    Public Sub RemoveOrder(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal oOrder As COrderStrategy)
        ' Removes only the first matching entry and does nothing when there is none.
        PeriodSignals(nPeriodicity, nCompression).colOrders.Remove(oOrder)
    End Sub

    ' Orders in the order of their entry signals.
    Public Sub CleanupSignals(ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        Dim col As List(Of COrderStrategy) = PeriodSignals(nPeriodicity, nCompression).colOrders
        ' Nothing entries go before sorting, since the comparison reads each order's date.
        col.RemoveAll(Function(o) o Is Nothing)
        ' List.Sort is not stable, so orders with equal entry dates may change their relative
        ' order.
        col.Sort(Function(a, b) a.dSigEntryDate.CompareTo(b.dSigEntryDate))
    End Sub

    ' The back-test (entries in nStartRecOpt..nEndRecOpt) and forward-test (later entries up to
    ' nLastRec) figures of the orders: trades, longs, shorts, net profit, hit rate, profit a trade.
    Public Sub CalcVotedStatistics(ByVal oDP As CNSDPBase, ByVal nBarsPerYear As Integer, ByVal oSymbol As INSSymbol, ByVal oProfitData As IProfitData,
                                   ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByVal nLastRec As Integer,
                                   ByVal nStartRecKey As Integer, ByVal nEndRecKey As Integer, ByVal nStartRecOpt As Integer, ByVal nEndRecOpt As Integer,
                                   ByVal bAllStrategies As Boolean, ByRef tSettings As TypeAnalyzeSettings)
        Dim o As CPeriodSignals = PeriodSignals(nPeriodicity, nCompression)
        ' A missing profit source or a zero factor counts as 1, so profits are not zeroed out.
        Dim fFactor As Single = If(oProfitData Is Nothing OrElse oProfitData.PriceFactor = 0, 1, CSng(oProfitData.PriceFactor))
        ' Starts from the stored stats so fields not computed here keep their values, then clears
        ' every back-test and forward-test figure.
        Dim t As TSTATS = o.tStats
        t.BarsPerYear = nBarsPerYear
        t.btnt = 0 : t.btnl = 0 : t.btns = 0 : t.btnp = 0 : t.bthr = 0 : t.btpt = 0
        t.ftnt = 0 : t.ftnl = 0 : t.ftns = 0 : t.ftnp = 0 : t.fthr = 0 : t.ftpt = 0
        Dim nBTWins, nFTWins As Integer
        For Each oOrder As COrderStrategy In o.colOrders
            Dim nRec As Integer = oOrder.nSigEntryRec
            ' Entries before nStartRecOpt or after nLastRec are not counted at all.
            If nRec < nStartRecOpt OrElse nRec > nLastRec Then Continue For
            ' An order with no exit (negative bar) is valued at nLastRec, and a later exit is
            ' capped there.
            Dim nExit As Integer = If(oOrder.nSigExitRec < 0, nLastRec, Math.Min(oOrder.nSigExitRec, nLastRec))
            ' Profit from closes: a long entered at 100 and left at 104 with factor 10 gives 40,
            ' the same trade short gives -40.
            Dim fProfit As Single = (oDP.Close(nExit) - oDP.Close(nRec)) * If(oOrder.bLong, 1, -1) * fFactor
            ' Entries up to nEndRecOpt count as back-test, later ones as forward-test.
            If nRec <= nEndRecOpt Then
                t.btnt += 1 : t.btnp += fProfit
                If oOrder.bLong Then t.btnl += 1 Else t.btns += 1
                If fProfit > 0 Then nBTWins += 1
            Else
                t.ftnt += 1 : t.ftnp += fProfit
                If oOrder.bLong Then t.ftnl += 1 Else t.ftns += 1
                If fProfit > 0 Then nFTWins += 1
            End If
        Next
        ' Hit rate in percent and profit a trade: 3 wins out of 4 trades gives 75; with no trades
        ' both stay 0.
        If t.btnt > 0 Then t.bthr = nBTWins * 100.0F / t.btnt : t.btpt = t.btnp / t.btnt
        If t.ftnt > 0 Then t.fthr = nFTWins * 100.0F / t.ftnt : t.ftpt = t.ftnp / t.ftnt
        o.tStats = t
    End Sub

    ' Writes the period's closed orders to the Orders_<strategy> table (replacing the symbol's rows of the period).
    Public Sub SaveOrders(ByVal oDP As CNSDPBase, ByVal sProfile As String, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short, ByRef tSettings As TypeAnalyzeSettings) Implements INSVotingSignals.SaveOrders
        If Database Is Nothing Then Exit Sub
        ' An unnamed set writes to [Orders_All Strategies]; the brackets allow spaces in the name.
        Dim sTable As String = "[Orders_" & If(Name = "", "All Strategies", Name) & "]"
        Dim bExists As Boolean
        ' Refreshed so a table made by another connection is seen; names are compared in brackets
        ' and without case.
        Database.TableDefs.Refresh()
        For Each td As dao.TableDef In Database.TableDefs
            If StrComp("[" & td.Name & "]", sTable, CompareMethod.Text) = 0 Then bExists = True
        Next
        If Not bExists Then
            Database.Execute("CREATE TABLE " & sTable & " (Symbol TEXT, Periodicity INTEGER, Compression INTEGER, TradeType INTEGER, EntryDate DATETIME, EntryPrice DOUBLE, ExitDate DATETIME, ExitPrice DOUBLE, Quantity DOUBLE, Commission DOUBLE)")
        End If
        ' Removes this symbol's rows for the period first, so saving again replaces them instead
        ' of adding duplicates.
        Dim qd As dao.QueryDef = Database.CreateQueryDef("", "DELETE FROM " & sTable & " WHERE Symbol = [pSymbol] AND Periodicity = [pPer] AND Compression = [pComp]")
        qd.Parameters("pSymbol").Value = Symbol : qd.Parameters("pPer").Value = CInt(nPeriodicity) : qd.Parameters("pComp").Value = nCompression
        qd.Execute()
        Dim rs As dao.Recordset = Database.OpenRecordset(sTable, dao.RecordsetTypeEnum.dbOpenDynaset)
        ' Every order of the period is written, including one still open.
        For Each oOrder As COrderStrategy In PeriodSignals(nPeriodicity, nCompression).colOrders
            rs.AddNew()
            rs.Fields("Symbol").Value = Symbol
            rs.Fields("Periodicity").Value = CInt(nPeriodicity)
            rs.Fields("Compression").Value = nCompression
            ' 2 marks a long trade and 1 a short one.
            rs.Fields("TradeType").Value = If(oOrder.bLong, 2, 1)
            rs.Fields("EntryDate").Value = oOrder.dEntryDate
            rs.Fields("EntryPrice").Value = oOrder.fEntryPrice
            ' An order with no exit still has a default date, before 1900, so its ExitDate and
            ' ExitPrice are left unset.
            If oOrder.dExitDate > #1/1/1900# Then rs.Fields("ExitDate").Value = oOrder.dExitDate : rs.Fields("ExitPrice").Value = oOrder.fExitPrice
            ' Quantity and commission are always written as 1 and 0.
            rs.Fields("Quantity").Value = 1
            rs.Fields("Commission").Value = 0
            rs.Update()
        Next
        rs.Close()
    End Sub

    ' Writes every period's vote line, statistics and orders, then the children, for ReadBinary.
    Public Sub ToBinary(ByVal oWriter As BinaryWriter, ByVal oPrices As CNSDPBase, ByVal bVoteLine As Boolean, ByVal bIndicators As Boolean, ByVal bConditions As Boolean,
                        ByVal bPatterns As Boolean, ByVal bSetups As Boolean, ByVal nVersion As Integer, ByVal oConditions As CConditionManager)
        ' The field order here must match ReadBinary exactly: header, then periods, then children.
        oWriter.Write(Name) : oWriter.Write(CInt(SymbolType)) : oWriter.Write(Symbol) : oWriter.Write(Country) : oWriter.Write(Exchange)
        oWriter.Write(mcolPeriods.Count)
        For Each kv As KeyValuePair(Of String, CPeriodSignals) In mcolPeriods
            Dim o As CPeriodSignals = kv.Value
            ' Each period: its key, bar count, signal count, then each signal and its bar as a
            ' pair.
            oWriter.Write(kv.Key) : oWriter.Write(o.nNumRecs) : oWriter.Write(o.anSignals.Length)
            For i As Integer = 0 To o.anSignals.Length - 1 : oWriter.Write(o.anSignals(i)) : oWriter.Write(o.anRecs(i)) : Next
            WriteStats(oWriter, o.tStats)
            oWriter.Write(o.colOrders.Count)
            For Each oOrder As COrderStrategy In o.colOrders
                ' Each order: side, two signal bars, four dates as Int64 through ToBinary, two
                ' prices, exit execution and rank, in the order ReadBinary reads them back.
                oWriter.Write(oOrder.bLong) : oWriter.Write(oOrder.nSigEntryRec) : oWriter.Write(oOrder.nSigExitRec)
                For Each d As Date In {oOrder.dSigEntryDate, oOrder.dSigExitDate, oOrder.dEntryDate, oOrder.dExitDate} : oWriter.Write(d.ToBinary()) : Next
                oWriter.Write(oOrder.fEntryPrice) : oWriter.Write(oOrder.fExitPrice) : oWriter.Write(oOrder.nExitExecution) : oWriter.Write(oOrder.fEntrySignalRank)
            Next
        Next
        ' Children follow, each written in this same layout, so the stream nests to any depth.
        oWriter.Write(mcolChildren.Count)
        For Each oChild As CVotingSignalsBase In mcolChildren
            oChild.ToBinary(oWriter, oPrices, bVoteLine, bIndicators, bConditions, bPatterns, bSetups, nVersion, oConditions)
        Next
    End Sub

    ' Reads what ToBinary wrote; the orders' signal bars are found again by date in adDates.
    Public Overridable Sub ReadBinary(ByVal oReader As BinaryReader, ByVal adDates() As Date, ByVal oConditions As CConditionManager)
        Name = oReader.ReadString() : SymbolType = CType(oReader.ReadInt32(), enuSymbolType) : Symbol = oReader.ReadString() : Country = oReader.ReadString() : Exchange = oReader.ReadString()
        ' Clears first, so reading replaces the contents rather than adding to them.
        mcolPeriods.Clear() : mcolChildren.Clear()
        ' The For limit is evaluated once, so the period count is read a single time; each key is
        ' read before its bar count, as written.
        For nPeriod As Integer = 1 To oReader.ReadInt32()
            Dim o As New CPeriodSignals
            mcolPeriods.Add(oReader.ReadString(), o)
            o.nNumRecs = oReader.ReadInt32()
            Dim n As Integer = oReader.ReadInt32()
            ReDim o.anSignals(n - 1) : ReDim o.anRecs(n - 1)
            For i As Integer = 0 To n - 1 : o.anSignals(i) = oReader.ReadInt32() : o.anRecs(i) = oReader.ReadInt32() : Next
            o.tStats = ReadStats(oReader)
            For i As Integer = 1 To oReader.ReadInt32()
                Dim oOrder As New COrderStrategy
                oOrder.bLong = oReader.ReadBoolean() : oOrder.nSigEntryRec = oReader.ReadInt32() : oOrder.nSigExitRec = oReader.ReadInt32()
                oOrder.dSigEntryDate = Date.FromBinary(oReader.ReadInt64()) : oOrder.dSigExitDate = Date.FromBinary(oReader.ReadInt64())
                oOrder.dEntryDate = Date.FromBinary(oReader.ReadInt64()) : oOrder.dExitDate = Date.FromBinary(oReader.ReadInt64())
                oOrder.fEntryPrice = oReader.ReadSingle() : oOrder.fExitPrice = oReader.ReadSingle() : oOrder.nExitExecution = oReader.ReadInt32() : oOrder.fEntrySignalRank = oReader.ReadSingle()
                ' Only the entry bar is looked up again, by exact date match; an entry date not
                ' found in adDates, and every exit bar, keep the stored value.
                If adDates IsNot Nothing Then
                    Dim nRec As Integer = Array.IndexOf(adDates, oOrder.dSigEntryDate)
                    If nRec >= 0 Then oOrder.nSigEntryRec = nRec
                End If
                o.colOrders.Add(oOrder)
            Next
        Next
        For i As Integer = 1 To oReader.ReadInt32()
            ' Each child is created as the same runtime type as this object, which therefore needs
            ' a public parameterless constructor.
            Dim oChild As CVotingSignalsBase = CType(Activator.CreateInstance(Me.GetType()), CVotingSignalsBase)
            oChild.ReadBinary(oReader, adDates, oConditions)
            mcolChildren.Add(oChild)
        Next
    End Sub

    Private Shared Sub WriteStats(ByVal oWriter As BinaryWriter, ByVal t As TSTATS)
        ' Boxed so that reflection can read the fields; WriteStats and ReadStats both walk
        ' GetFields the same way and stay aligned, so adding, removing or retyping a TSTATS field
        ' changes the layout and older saved data no longer reads back.
        Dim o As Object = t
        For Each f As Reflection.FieldInfo In GetType(TSTATS).GetFields()
            Dim v As Object = f.GetValue(o)
            Select Case True
                Case TypeOf v Is Integer : oWriter.Write(CInt(v))
                Case TypeOf v Is Short : oWriter.Write(CShort(v))
                Case TypeOf v Is Single : oWriter.Write(CSng(v))
                Case TypeOf v Is Boolean : oWriter.Write(CBool(v))
                ' Any other field type is written as text, with Nothing written as an empty
                ' string.
                Case Else : oWriter.Write(If(v Is Nothing, "", v.ToString()))
            End Select
        Next
    End Sub

    Private Shared Function ReadStats(ByVal oReader As BinaryReader) As TSTATS
        ' Held as Object so each SetValue changes this one instance, which is the one returned.
        Dim o As Object = New TSTATS
        For Each f As Reflection.FieldInfo In GetType(TSTATS).GetFields()
            Select Case f.FieldType
                Case GetType(Integer) : f.SetValue(o, oReader.ReadInt32())
                Case GetType(Short) : f.SetValue(o, oReader.ReadInt16())
                Case GetType(Single) : f.SetValue(o, oReader.ReadSingle())
                Case GetType(Boolean) : f.SetValue(o, oReader.ReadBoolean())
                Case Else : f.SetValue(o, oReader.ReadString())
            End Select
        Next
        Return CType(o, TSTATS)
    End Function

    ' The orders of the period's voted signals (stop and reverse): a long or short signal opens an order at its bar's
    ' close and closes the one of the other side; an exit signal closes the open one. The last order may stay open.
    Public Sub AddSignalOrders(ByVal oDP As CNSDPBase, ByVal nPeriodicity As enuPeriodicity, ByVal nCompression As Short)
        ' Orders are appended to any already stored; running it twice for a period adds each order
        ' twice.
        Dim o As CPeriodSignals = PeriodSignals(nPeriodicity, nCompression)
        Dim oOpen As COrderStrategy = Nothing
        For i As Integer = 0 To o.anSignals.Length - 1
            Dim nRec As Integer = o.anRecs(i)
            ' When both bits are set the long one wins, since bShort requires bLong to be false.
            Dim bLong As Boolean = (o.anSignals(i) And enuSignals.enuSignalsLong) <> 0
            Dim bShort As Boolean = (o.anSignals(i) And enuSignals.enuSignalsShort) <> 0 AndAlso Not bLong
            ' An opposite-side entry or an exit bit closes the open order; a same-side entry keeps
            ' it open and opens no other, and an exit with no open order does nothing.
            If oOpen IsNot Nothing AndAlso (((bLong OrElse bShort) AndAlso bLong <> oOpen.bLong) OrElse (o.anSignals(i) And enuSignals.enuSignalsExit) <> 0) Then
                ' The exit is taken at the close of the signal's bar, and the fill date equals the
                ' signal date.
                oOpen.nSigExitRec = nRec : oOpen.dSigExitDate = oDP.Date(nRec) : oOpen.dExitDate = oOpen.dSigExitDate : oOpen.fExitPrice = oDP.Close(nRec)
                oOpen = Nothing
            End If
            ' A signal carrying both an exit bit and an entry closes the old order and opens the
            ' new one on the same bar: long at 5, long at 9, short at 20 gives a long from 5 to 20
            ' and a short from 20.
            If oOpen Is Nothing AndAlso (bLong OrElse bShort) Then
                oOpen = New COrderStrategy With {.bLong = bLong, .nSigEntryRec = nRec, .dSigEntryDate = oDP.Date(nRec), .dEntryDate = oDP.Date(nRec), .fEntryPrice = oDP.Close(nRec)}
                o.colOrders.Add(oOpen)
            End If
        Next
    End Sub
End Class
