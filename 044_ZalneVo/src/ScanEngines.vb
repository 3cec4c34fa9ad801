Option Explicit On

Imports System.IO
Imports DrasaDex

' The fundamentals scan engine (goFundamentalScans): the fields and the classification tables of a symbols database.
Public Class CFundamentalScans

    Private ReadOnly moDB As CClientDatabase

    Public Sub New(ByVal oDB As CClientDatabase)
        moDB = oDB
    End Sub

    ' The numeric columns of the Symbols table.
    Public Function GetFields(ByRef atFields() As TypeOmniField) As Integer
        ' The condition matches no row, so the query returns only the table's schema, which is
        ' enough to list the column types.
        Dim dt As DataTable = moDB.GetDataTable("SELECT * FROM [Symbols] WHERE 1=0")
        Dim colFields As New List(Of TypeOmniField)
        For Each oColumn As DataColumn In dt.Columns
            Select Case Type.GetTypeCode(oColumn.DataType)
                ' Only integer, floating and decimal columns qualify; text, date and boolean
                ' columns are left out.
                Case TypeCode.Int16, TypeCode.Int32, TypeCode.Int64, TypeCode.Single, TypeCode.Double, TypeCode.Decimal
                    ' The column named Type is skipped without regard to case. The caption is the
                    ' column name itself.
                    If String.Compare(oColumn.ColumnName, "Type", True) <> 0 Then colFields.Add(New TypeOmniField With {.sField = oColumn.ColumnName, .sCaption = oColumn.ColumnName})
            End Select
        Next
        ' atFields is always set, to an empty array when no column qualifies, so the count
        ' returned is never less than zero.
        atFields = colFields.ToArray
        Return atFields.Length
    End Function

    ' The rows (ID, Name) of a classification table; 0 when the database has none.
    Private Function GetTable(ByVal sTable As String, ByRef anIDs() As Integer, ByRef asNames() As String) As Integer
        ' The outputs are set to empty arrays first, so a missing table still hands back arrays
        ' rather than Nothing.
        anIDs = New Integer() {}
        asNames = New String() {}
        If Not moDB.TableExists(sTable) Then Return 0
        Dim dt As DataTable = moDB.GetDataTable("SELECT [ID], [Name] FROM [" & sTable & "] ORDER BY [Name]")
        ' Both arrays come from the same rows in the same Name order, so index i of anIDs pairs
        ' with index i of asNames.
        anIDs = dt.Rows.Cast(Of DataRow).Select(Function(dr) CInt(dr("ID"))).ToArray
        asNames = dt.Rows.Cast(Of DataRow).Select(Function(dr) CStr(dr("Name"))).ToArray
        Return anIDs.Length
    End Function

    Public Function GetSectors(ByRef anIDs() As Integer, ByRef asNames() As String) As Integer
        Return GetTable("Sectors", anIDs, asNames)
    End Function

    Public Function GetGroups(ByRef anIDs() As Integer, ByRef asNames() As String) As Integer
        Return GetTable("Groups", anIDs, asNames)
    End Function

    Public Function GetSubGroups(ByRef anIDs() As Integer, ByRef asNames() As String) As Integer
        Return GetTable("SubGroups", anIDs, asNames)
    End Function

    Public Function GetETFFamilies(ByRef anIDs() As Integer, ByRef asNames() As String) As Integer
        Return GetTable("ETFFamilies", anIDs, asNames)
    End Function

    Public Function GetETFCategories(ByRef anIDs() As Integer, ByRef asNames() As String) As Integer
        Return GetTable("ETFCategories", anIDs, asNames)
    End Function

    Public ReadOnly Property ETFDataReady() As Boolean
        Get
            ' This is True only when both ETF tables exist, so the family and category lists can
            ' be read together.
            Return moDB.TableExists("ETFFamilies") AndAlso moDB.TableExists("ETFCategories")
        End Get
    End Property

End Class

' The technical scan engine (goTechnicalScans): daily bars of a symbol from the history cache, else from the
' program's data manager (goDPMgr), which then fill the cache.
Public Class CTechnicalScans

    ''' <summary>
    ''' Initialize sets this flag whether or not the cache was loaded.
    ''' </summary>
    Private mbInitialized As Boolean

    Public ReadOnly Property IsInitialized() As Boolean
        Get
            Return mbInitialized
        End Get
    End Property

    Public Sub Initialize(ByVal bLoadCache As Boolean)
        ' The cache is read only when the caller asks for it, a cache object exists and its file
        ' is on disk. Otherwise the cache loads lazily on first use.
        If bLoadCache AndAlso goOneHistoryFile IsNot Nothing AndAlso goOneHistoryFile.Exists Then goOneHistoryFile.Load()
        mbInitialized = True
    End Sub

    ''' <summary>
    ''' The bars come from the cache first and from goDPMgr on a miss. They are cut to the last
    ''' nNumBars bars and copied into a new COTDPBase. The result is False, with oDP left Nothing,
    ''' when neither source has bars.
    ''' </summary>
    Public Function LoadDPData(ByVal tSymbol As TypeSymbol, ByVal nNumBars As Integer, ByVal bUseCache As Boolean, ByRef oDP As COTDPBase) As Boolean
        Dim atBars() As TypeBar = Nothing
        oDP = Nothing
        ' With bUseCache False the cache is not read, but bars fetched below are still written to
        ' it.
        If bUseCache AndAlso goOneHistoryFile IsNot Nothing Then atBars = goOneHistoryFile.GetBars(tSymbol)
        If atBars Is Nothing AndAlso goDPMgr IsNot Nothing Then
            Dim tDPSymbol As tSymbol = Nothing
            Dim oSource As IOTDP = goDPMgr.GetDPEx(tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nType, tDPSymbol, enuPeriodicity.enuPeriodDaily, 1, False)
            ' If there is no source or it has no records, the method returns here with oDP still
            ' Nothing.
            If oSource Is Nothing OrElse oSource.NumRec = 0 Then Return False
            ' Only a CNSDPBase source supplies opens here. For any other source the close is used
            ' as the open.
            Dim oBase As CNSDPBase = TryCast(oSource, CNSDPBase)
            ReDim atBars(oSource.NumRec - 1)
            For i As Integer = 0 To oSource.NumRec - 1
                atBars(i).dDate = oSource.Date(i)
                atBars(i).tQuote.SetQuote(If(oBase Is Nothing, oSource.Close(i), oBase.Open(i)), oSource.High(i), oSource.Low(i), oSource.Close(i), oSource.Volume(i))
            Next
            ' SetBars keeps at most MaxNumBars bars, 500 by default, so a later cached read can
            ' hold fewer bars than this fetch.
            If goOneHistoryFile IsNot Nothing Then goOneHistoryFile.SetBars(tSymbol, atBars)
        End If
        If atBars Is Nothing OrElse atBars.Length = 0 Then Return False
        ' For example, with 800 bars and nNumBars 250, nFirst is 550 and bars 550 to 799 are kept.
        ' With 100 bars it is 0 and all are kept, and any nNumBars of zero or less keeps all.
        Dim nFirst As Integer = If(nNumBars > 0, Math.Max(0, atBars.Length - nNumBars), 0)
        atBars = atBars.Skip(nFirst).ToArray
        oDP = New COTDPBase
        oDP.Initialize(tSymbol.sSymbol, tSymbol.sCountry, tSymbol.sExchange, tSymbol.nType, 0.01, Nothing, Nothing, goDPMgr, Nothing, Nothing)
        ' The arrays are parallel, one entry a bar in the same date order. The last one is
        ' zero-filled with the same length.
        oDP.SetPriceArr(atBars.Length, atBars.Select(Function(b) b.tQuote.fOpen).ToArray, atBars.Select(Function(b) b.tQuote.fHigh).ToArray, atBars.Select(Function(b) b.tQuote.fLow).ToArray,
                        atBars.Select(Function(b) b.tQuote.fClose).ToArray, atBars.Select(Function(b) b.tQuote.fVolume).ToArray, atBars.Select(Function(b) b.dDate).ToArray, New Single(atBars.Length - 1) {})
        Return True
    End Function

End Class

Public Delegate Sub FileStatusCallback(ByVal sMessage As String)
Public Delegate Sub FileProgressCallback(ByVal nProgress As Integer)
Public Delegate Function ProcessCancelledCallback() As Boolean
Public Delegate Sub EnableCancelCallback(ByVal bEnable As Boolean)

' The one-file history cache (goOneHistoryFile): the last MaxNumBars daily bars of every symbol scanned, in one
' binary file (per symbol: key, bar count, then date ticks, open, high, low, close, volume a bar).
Public Class COneHistoryFile

    ''' <summary>
    ''' mcolBars is Nothing until loaded; GetBars, SetBars and EndDate then call Load on first use.
    ''' mbDirty decides whether Save writes anything. A MaxNumBars of zero or less turns off
    ''' trimming.
    ''' </summary>
    Private ReadOnly msPath As String
    Private mcolBars As Dictionary(Of String, TypeBar())
    Private mbDirty As Boolean
    Public MaxNumBars As Integer = 500
    Private moStatus As FileStatusCallback
    Private moProgress As FileProgressCallback
    Private moCancelled As ProcessCancelledCallback
    Private moEnableCancel As EnableCancelCallback

    Public Sub New(ByVal sPath As String)
        msPath = sPath
    End Sub

    Public Sub InitializeStatus(ByVal oStatus As FileStatusCallback, ByVal oProgress As FileProgressCallback, ByVal oCancelled As ProcessCancelledCallback, ByVal oEnableCancel As EnableCancelCallback)
        moStatus = oStatus
        moProgress = oProgress
        moCancelled = oCancelled
        moEnableCancel = oEnableCancel
    End Sub

    Public ReadOnly Property Exists() As Boolean
        Get
            Return File.Exists(msPath)
        End Get
    End Property

    Private Shared Function Key(ByVal tSymbol As TypeSymbol) As String
        ' The exchange is not part of the key, so symbols that differ only by exchange share one
        ' entry. The key is upper-cased: "ibm", "us" with type value 1 gives "IBM|US|1".
        Return (tSymbol.sSymbol & "|" & tSymbol.sCountry & "|" & CInt(tSymbol.nType)).ToUpperInvariant
    End Function

    ''' <summary>
    ''' This starts an empty cache and marks it changed, so Save overwrites any existing file with a
    ''' file holding a count of zero.
    ''' </summary>
    Public Sub Create()
        mcolBars = New Dictionary(Of String, TypeBar())
        mbDirty = True
        Save()
    End Sub

    Public Sub Load()
        ' The dictionary is set before the existence check, so a missing file leaves an empty,
        ' loaded cache and later calls do not try to load again.
        mcolBars = New Dictionary(Of String, TypeBar())
        If Not Exists Then Exit Sub
        If moStatus IsNot Nothing Then moStatus(TL("Loading the history cache..."))
        Using oReader As New BinaryReader(File.OpenRead(msPath))
            Dim nSymbols As Integer = oReader.ReadInt32
            For n As Integer = 0 To nSymbols - 1
                Dim sKey As String = oReader.ReadString
                ' The array is sized from the stored count; a count of 0 gives an empty array.
                Dim atBars(oReader.ReadInt32 - 1) As TypeBar
                For i As Integer = 0 To atBars.Length - 1
                    atBars(i).dDate = New Date(oReader.ReadInt64)
                    ' The arguments are evaluated left to right, so the five Singles are read in
                    ' the order Save writes them: open, high, low, close, volume.
                    atBars(i).tQuote.SetQuote(oReader.ReadSingle, oReader.ReadSingle, oReader.ReadSingle, oReader.ReadSingle, oReader.ReadSingle)
                Next
                mcolBars(sKey) = atBars
                ' With 3 symbols this reports 33, 67 and 100. With 0 symbols the loop does not
                ' run, so there is no division by zero.
                If moProgress IsNot Nothing Then moProgress(CInt(100 * (n + 1) / nSymbols))
            Next
        End Using
    End Sub

    Public Sub Save()
        ' Nothing is written when the cache was never loaded or nothing changed since the last
        ' write.
        If mcolBars Is Nothing OrElse Not mbDirty Then Exit Sub
        ' Backslashes are turned into the platform's separator before the folder is taken.
        ' CreateDirectory does nothing when the folder exists.
        Directory.CreateDirectory(Path.GetDirectoryName(msPath.Replace("\"c, Path.DirectorySeparatorChar)))
        ' File.Create truncates the file, so the whole cache is rewritten each time.
        Using oWriter As New BinaryWriter(File.Create(msPath))
            oWriter.Write(mcolBars.Count)
            For Each kv As KeyValuePair(Of String, TypeBar()) In mcolBars
                oWriter.Write(kv.Key)
                oWriter.Write(kv.Value.Length)
                For Each tBar As TypeBar In kv.Value
                    oWriter.Write(tBar.dDate.Ticks)
                    oWriter.Write(tBar.tQuote.fOpen) : oWriter.Write(tBar.tQuote.fHigh) : oWriter.Write(tBar.tQuote.fLow) : oWriter.Write(tBar.tQuote.fClose) : oWriter.Write(tBar.tQuote.fVolume)
                Next
            Next
        End Using
        mbDirty = False
    End Sub

    Public Function GetBars(ByVal tSymbol As TypeSymbol) As TypeBar()
        If mcolBars Is Nothing Then Load()
        Dim atBars() As TypeBar = Nothing
        ' On a miss atBars stays Nothing, which LoadDPData takes as a cache miss. On a hit the
        ' stored array itself is returned.
        mcolBars.TryGetValue(Key(tSymbol), atBars)
        Return atBars
    End Function

    Public Sub SetBars(ByVal tSymbol As TypeSymbol, ByVal atBars() As TypeBar)
        If mcolBars Is Nothing Then Load()
        ' For example, 800 bars with MaxNumBars 500 skips 300 and keeps the newest 500, assuming
        ' the oldest bars come first.
        mcolBars(Key(tSymbol)) = If(MaxNumBars > 0 AndAlso atBars.Length > MaxNumBars, atBars.Skip(atBars.Length - MaxNumBars).ToArray, atBars)
        mbDirty = True
    End Sub

    ' The date of the newest bar cached.
    Public ReadOnly Property EndDate() As Date
        Get
            If mcolBars Is Nothing Then Load()
            ' This is the value returned when no series holds a bar.
            Dim dEnd As Date = #12/30/1899#
            For Each atBars As TypeBar() In mcolBars.Values
                ' Each series' last element is taken as its newest bar, which holds when the bars
                ' are in ascending date order.
                If atBars.Length > 0 AndAlso atBars(atBars.Length - 1).dDate > dEnd Then dEnd = atBars(atBars.Length - 1).dDate
            Next
            Return dEnd
        End Get
    End Property

    Public Sub BackupCacheFile()
        ' Pending changes are written first, so the backup matches memory.
        Save()
        If Exists Then File.Copy(msPath, msPath & ".bak", True)
    End Sub

    Public Sub RestoreCacheFile()
        If Not File.Exists(msPath & ".bak") Then Exit Sub
        File.Copy(msPath & ".bak", msPath, True)
        ' Dropping the dictionary makes the next access load the restored file. Changes not yet
        ' saved are lost.
        mcolBars = Nothing
    End Sub

    ' Writes what changed and lets the memory go; the next use reads the file again.
    Public Sub Unload()
        Save()
        mcolBars = Nothing
    End Sub

End Class

' The group statistics of a member against its group, on the closes of the dates both series have.
Public Module modGroupCalculations

    Public Function GetClose(ByVal atChildBars() As TypeBar, ByVal atParentBars() As TypeBar, ByRef afChildClose() As Single, ByRef afParentClose() As Single) As Boolean
        ' Parent closes are keyed by calendar date with the time dropped. If a date repeats, the
        ' later bar's close wins.
        Dim colParent As New Dictionary(Of Date, Single)
        For Each tBar As TypeBar In atParentBars
            colParent(tBar.dDate.Date) = tBar.tQuote.fClose
        Next
        Dim colChild As New List(Of Single), colParentClose As New List(Of Single)
        ' The child's order is kept and only dates the parent also has are taken, so the two
        ' outputs stay index-aligned.
        For Each tBar As TypeBar In atChildBars
            Dim fParent As Single
            If colParent.TryGetValue(tBar.dDate.Date, fParent) Then
                colChild.Add(tBar.tQuote.fClose)
                colParentClose.Add(fParent)
            End If
        Next
        afChildClose = colChild.ToArray
        afParentClose = colParentClose.ToArray
        ' At least two common closes are needed to form one return.
        Return afChildClose.Length > 1
    End Function

    Private Function Returns(ByVal afClose() As Single, ByVal nPeriods As Integer) As Double()
        ' For example, 10 closes and nPeriods 5 give nFirst 5 and returns at indexes 5 to 9. When
        ' nPeriods is 9 or more, the start stays at 1. A zero previous close gives a return of 0.
        Dim nFirst As Integer = Math.Max(1, afClose.Length - nPeriods)
        Return Enumerable.Range(nFirst, afClose.Length - nFirst).Select(Function(i) If(afClose(i - 1) = 0, 0.0, afClose(i) / afClose(i - 1) - 1.0)).ToArray
    End Function

    Private Function Pearson(ByVal adX() As Double, ByVal adY() As Double) As Double
        ' The two arrays are taken to have equal length. Fewer than two points, or a flat series
        ' (zero variance), gives 0 instead of a division by zero.
        If adX.Length < 2 Then Return 0
        Dim dMeanX As Double = adX.Average, dMeanY As Double = adY.Average
        Dim dCov As Double = 0, dVarX As Double = 0, dVarY As Double = 0
        For i As Integer = 0 To adX.Length - 1
            dCov += (adX(i) - dMeanX) * (adY(i) - dMeanY)
            dVarX += (adX(i) - dMeanX) ^ 2
            dVarY += (adY(i) - dMeanY) ^ 2
        Next
        If dVarX = 0 OrElse dVarY = 0 Then Return 0
        Return dCov / Math.Sqrt(dVarX * dVarY)
    End Function

    ' The correlation of the daily returns over nCorrPeriods bars, taken at each of the last nSecantPeriods bars
    ' (at least one) and smoothed by an EMA of nEMAPeriods.
    Public Function Correlation(ByVal afChild() As Single, ByVal afParent() As Single, ByVal nCorrPeriods As Integer, ByVal nEMAPeriods As Integer, ByVal nSecantPeriods As Integer) As Single
        ' The number of end points is the larger of nEMAPeriods and nSecantPeriods, at least 1.
        ' For example, 100 closes with 10 and 5 give nPoints 10, ends 91 to 100 and an EMA factor
        ' of 2/11.
        Dim nPoints As Integer = Math.Max(1, Math.Max(nEMAPeriods, nSecantPeriods))
        Dim dEMA As Double = Double.NaN
        Dim dFactor As Double = 2.0 / (Math.Max(1, nEMAPeriods) + 1)
        ' The first end is at least 2, so each prefix has at least one return.
        For nEnd As Integer = Math.Max(2, afChild.Length - nPoints + 1) To afChild.Length
            Dim dCorr As Double = Pearson(Returns(afChild.Take(nEnd).ToArray, nCorrPeriods), Returns(afParent.Take(nEnd).ToArray, nCorrPeriods))
            ' The first correlation seeds the EMA; each later one moves it by dFactor toward the
            ' new value.
            dEMA = If(Double.IsNaN(dEMA), dCorr, dEMA + dFactor * (dCorr - dEMA))
        Next
        ' dEMA is still NaN only when the loop never ran, with fewer than two closes, and then 0
        ' is returned.
        Return If(Double.IsNaN(dEMA), 0, CSng(dEMA))
    End Function

    ' The member's returns' covariance with the group's over the group's variance, over nPeriods bars.
    Public Function GroupBeta(ByVal afChild() As Single, ByVal afParent() As Single, ByVal nPeriods As Integer) As Single
        ' The group's returns are X and the member's are Y. The sums below are not divided by the
        ' count, because it cancels in the ratio.
        Dim adX() As Double = Returns(afParent, nPeriods), adY() As Double = Returns(afChild, nPeriods)
        If adX.Length < 2 Then Return 0
        Dim dMeanX As Double = adX.Average, dMeanY As Double = adY.Average
        Dim dVar As Double = adX.Sum(Function(d) (d - dMeanX) ^ 2)
        If dVar = 0 Then Return 0
        Return CSng(Enumerable.Range(0, adX.Length).Sum(Function(i) (adX(i) - dMeanX) * (adY(i) - dMeanY)) / dVar)
    End Function

    ' The member's change over nPeriods bars against the group's, 100 when they moved alike.
    Public Function GroupRelativeStrength(ByVal afChild() As Single, ByVal afParent() As Single, ByVal nPeriods As Integer) As Single
        Dim nLast As Integer = afChild.Length - 1
        Dim nFirst As Integer = Math.Max(0, nLast - nPeriods)
        ' This returns 0 for fewer than two closes, an nPeriods of zero or less, or a zero
        ' divisor. Otherwise, for example, a child going from 50 to 60 with the group going from
        ' 100 to 110 gives 100 × 1.2 / 1.1, about 109.1.
        If nLast <= nFirst OrElse afChild(nFirst) = 0 OrElse afParent(nFirst) = 0 OrElse afParent(nLast) = 0 Then Return 0
        Return CSng(100.0 * (afChild(nLast) / afChild(nFirst)) / (afParent(nLast) / afParent(nFirst)))
    End Function

End Module

' The user's custom groups (goGroupsManager): the lists of type custom group.
Public Class CCustomGroupManager

    Public Function GetGroups() As CSymbolListCollection
        Dim oGroups As New CSymbolListCollection
        ' Without a list manager this returns an empty collection rather than Nothing.
        If goSymbolListManager Is Nothing Then Return oGroups
        For Each oList As CSymbolList In goSymbolListManager.GetLists(False, "")
            If oList.IsCustomGroup Then oGroups.Add(oList)
        Next
        Return oGroups
    End Function

End Class

' The brokerage accounts whose positions make the OmniVest lists (goOmniVestManager): account name and its symbols.
Public Class COmniVestAccountsManager
    ''' <summary>
    ''' Account names match without regard to case.
    ''' </summary>
    Public ReadOnly Accounts As New Dictionary(Of String, List(Of TypeSymbol))(StringComparer.OrdinalIgnoreCase)
End Class

' The vendors' symbol translations (moTranslation): the vendors database's table Translations (Vendor, Symbol, VendorSymbol).
Public Class CVendorsUtils

    ''' <summary>
    ''' Keys are "Vendor|Symbol" and match without regard to case.
    ''' </summary>
    Private ReadOnly mcolTranslations As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal sVendorsDatabase As String)
        ' With no file or no Translations table the map stays empty, and TranslateSymbol returns
        ' each symbol unchanged.
        If Not File.Exists(sVendorsDatabase) Then Exit Sub
        Using oDB As New OTUtility2016.CADOConnection("Data Source=" & sVendorsDatabase)
            If Not oDB.TableExists("Translations") Then Exit Sub
            For Each dr As DataRow In oDB.GetDataTable("SELECT [Vendor], [Symbol], [VendorSymbol] FROM [Translations]", "Translations").Rows
                ' When a vendor and symbol pair repeats, the last row read wins.
                mcolTranslations(dr("Vendor").ToString & "|" & dr("Symbol").ToString) = dr("VendorSymbol").ToString
            Next
        End Using
    End Sub

    Public Function TranslateSymbol(ByVal sVendor As String, ByVal sSymbol As String) As String
        Dim sVendorSymbol As String = Nothing
        ' A pair with no entry returns the input symbol, so callers always get a usable symbol.
        Return If(mcolTranslations.TryGetValue(sVendor & "|" & sSymbol, sVendorSymbol), sVendorSymbol, sSymbol)
    End Function

End Class
