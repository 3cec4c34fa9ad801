' Reads option bid and ask quotes from daily comma-separated quote files, one per trading day, and
' from per-contract files under an index folder. Quotes come back either for one date or as a
' daily series that ends before expiry. LoadOptionFiles must run first, because it maps dates to
' raw files, stores the holiday calendar provider and loads the indexed underlyings. The EX
' methods try the per-contract files first and fall back to a raw scan. Raw scans write each
' chosen quote through Write, so OpenWriteStream must be called before them. Caches live in
' instance fields, which callers share through GetInstance.
Option Strict Off
Option Explicit On
Imports DrasaDex
Imports System.Collections.Generic
Imports OTUtility2016
Imports System.IO
Imports System.Runtime.InteropServices.Marshal
Imports System.Runtime.InteropServices
Imports System.Collections.Specialized

Public Class CTempLoadOpraOptionData
    ''' <summary>
    ''' Maps each trading date to the full path of its raw quote file. SortedList keeps the keys
    ''' ascending, so positional Keys(i) lookups walk the dates in order and the last key is the
    ''' newest day. LoadOptionFiles fills it once, and a second file naming the same date makes Add
    ''' throw.
    ''' </summary>
    Dim mcolhistoryDates As New SortedList(Of Date, String)(2000)

    Dim msFiles() As String
    'dictionary of complete option data
    Dim msSymbol As String = ""
    ''' <summary>
    ''' Daily-series cache from OSI symbol to a bid array of nBars+1 entries. Entry 0 is the newest
    ''' usable trading day and higher entries go back in time. It holds every contract of msSymbol
    ''' with expiry mdExpDate seen in the last scan, so another strike or call/put flag is served
    ''' without rescanning.
    ''' </summary>
    Dim mcolBids As New SortedList(Of String, Single())
    ''' <summary>
    ''' Ask counterpart of mcolBids, with the same keys and bar indexing; the two are always cleared
    ''' and filled together.
    ''' </summary>
    Dim mcolAsks As New SortedList(Of String, Single())

    ''' <summary>
    ''' Together with msSymbol and mnBars, decides whether the daily caches still fit a request. The
    ''' single-date load resets it so that the next series request rescans.
    ''' </summary>
    Public mdExpDate As Date

    ''' <summary>
    ''' Used only for its TradePeriodPC.IsHoliday calendar. It is set in LoadOptionFiles and is
    ''' needed before any series load.
    ''' </summary>
    Dim moDP As COTDPBase
    Public mnBars As Integer

    ''' <summary>
    ''' mfStrike, mbCall and mbCopyLocal record the last request, but none of the cache tests in
    ''' this class read them.
    ''' </summary>
    Public mfStrike As Single
    Public mbCall As Boolean
    Public mbCopyLocal As Boolean
    ''' <summary>
    ''' End date found by the scan that built mcolBids and mcolAsks; it is handed back on cache
    ''' hits.
    ''' </summary>
    Dim mdEndDate As Date

    Dim mafChar() As Char

    'dictionary for trade plan
    Private mcolTradeplan As New SortedList(Of String, SortedList(Of Date, Single())) 'symbol and date and iv

    ' Holds our static instance of the class.
    Private Shared moInstance As CTempLoadOpraOptionData


    Public Sub New()

    End Sub

    ''' <summary>
    ''' Returns the one shared instance and creates it on the first call. The caches and the output
    ''' stream are instance fields, so callers must share this object to benefit from them.
    ''' </summary>
    Public Shared Function GetInstance() As CTempLoadOpraOptionData

        Dim sEx As String = String.Empty

        Try

            'Create a singleton if none has been creted yet.
            If moInstance Is Nothing Then
                moInstance = New CTempLoadOpraOptionData()
            End If
            Return moInstance

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)

        End Try
    End Function

    ''' <summary>
    ''' Records the holiday provider on every call. It builds the date-to-file map, mdLastDate and
    ''' the indexed symbol list only the first time, because a non-empty map causes the early exit.
    ''' </summary>
    Public Sub LoadOptionFiles(ByVal oDp As COTDPBase)

        Dim sEx As String = String.Empty

        Try

            Dim dDate As Date
            Dim nIndex As Integer
            Dim sPath As String = ""

            moDP = oDp

            'no need to load data again
            If mcolhistoryDates.Count > 0 Then Exit Sub

            If mafChar Is Nothing Then
                mafChar = vbCrLf.ToCharArray
            End If

            Dim colini As SortedList
            ' The raw folder comes from the Path key of the Raw section in optionTest.ini in the
            ' application folder. Only names matching Option*.txt are taken.
            colini = CIni.LoadSectionFromIni(AppPath() & "\optionTest.ini", "Raw", "")
            sPath = colini.Item("Path").ToString
            msFiles = Directory.GetFiles(sPath, "Option*.txt")

            For nIndex = 0 To msFiles.Length - 1
                dDate = DateFromFileName(Path.GetFileNameWithoutExtension(msFiles(nIndex)))
                mcolhistoryDates.Add(dDate, msFiles(nIndex))
            Next nIndex

            ' With no matching files the map stays empty, and this positional lookup throws.
            mdLastDate = mcolhistoryDates.Keys(mcolhistoryDates.Count - 1)

            LoadIndexedSymbols()

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)

        End Try
    End Sub

    ''' <summary>
    ''' Takes the digits after the last m, d and y in the name, which must appear in that order, and
    ''' offsets the year from 2000. For example, a name ending m7d4y21 gives month 7, day 4 and year
    ''' 2021. Any other layout makes Integer.Parse or the Date constructor throw.
    ''' </summary>
    Private Function DateFromFileName(ByVal sFileName As String) As Date
        Dim nDay As Integer
        Dim nMonth As Integer
        Dim nYear As Integer
        Dim dDate As Date

        Dim nYearIndex As Integer = sFileName.LastIndexOf("y")
        nYear = 2000 + Integer.Parse(sFileName.Substring(nYearIndex + 1))
        Dim nDIndex As Integer = sFileName.LastIndexOf("d")
        nDay = Integer.Parse(sFileName.Substring(nDIndex + 1, nYearIndex - nDIndex - 1))
        Dim nMonthIndex As Integer = sFileName.LastIndexOf("m")
        nMonth = Integer.Parse(sFileName.Substring(nMonthIndex + 1, nDIndex - nMonthIndex - 1))
        dDate = New Date(nYear, nMonth, nDay)
        Return dDate
    End Function

    Private mColIndexedSymbols As List(Of String)
    Private msIndexRoot As String

    ''' <summary>
    ''' The Path key of the Index section gives msIndexRoot, and Index.txt there is split on commas.
    ''' Entries are stored exactly as split, with no trimming. LoadSymbol then matches against them
    ''' with List.Contains, which is case-sensitive.
    ''' </summary>
    Private Sub LoadIndexedSymbols()
        Dim colini As SortedList
        colini = CIni.LoadSectionFromIni(AppPath() & "\optionTest.ini", "Index", "")
        msIndexRoot = colini.Item("Path").ToString
        Dim rdr As StreamReader = New StreamReader(msIndexRoot & "\Index.txt")
        Dim sText As String = rdr.ReadToEnd

        Dim asLine() As String = sText.Split(New Char() {","})
        rdr.Close()
        mColIndexedSymbols = New List(Of String)(asLine.Length)
        Dim nIndex As Integer
        For nIndex = 0 To asLine.Length - 1
            mColIndexedSymbols.Add(asLine(nIndex))
        Next
    End Sub

    ''' <summary>
    ''' Newest raw-file date. It is reported as the end date when an indexed contract has no
    ''' per-contract file.
    ''' </summary>
    Private mdLastDate As Date

    ''' <summary>
    ''' Returns bid and ask for one contract on one date. It scans that date's raw file and caches
    ''' the pair per contract symbol and date; a change of underlying discards the whole cache.
    ''' </summary>
    Public Function LoadOptionData(ByVal sUnderLying As String, ByVal oContract As IOptionContract, ByVal dCurDate As Date, ByVal bCopyLocal As Boolean, ByRef dEndDate As Date) As Single()

        Dim sEx As String = String.Empty

        Dim rdr As StreamReader = Nothing
        Try

            Dim afData(1) As Single


            mbCopyLocal = bCopyLocal
            ' Dropping the time makes the date match the midnight keys of the history map and of
            ' the per-contract cache.
            dCurDate = dCurDate.Date
            ' The comparison ignores case, so a change of letter case alone keeps the cache.
            If StrComp(msSymbol, sUnderLying, CompareMethod.Text) <> 0 Then
                'symbol is not loaded yet.or underlying is different
                mcolTradeplan.Clear()
                msSymbol = sUnderLying
                ' The daily cache belongs to the previous underlying, so it must not match now.
                mdExpDate = Nothing
            End If

            ' A date already scanned for this contract returns the cached pair, including a zero
            ' pair left by an earlier scan that matched nothing.
            If TradePlanContractExits(oContract, dCurDate, afData) Then
                Return afData
            End If

            'optimize for day range when no new files
            If mcolhistoryDates.ContainsKey(dCurDate) Then
                'load the files here
            Else
                ' With no raw file for this date, a zero pair comes back, and nothing is cached or
                ' written.
                Return afData
            End If

            Dim sLine As String
            Dim asLine() As String
            Dim sSymbol As String = oContract.Contract.Symbol
            Dim bCall As Boolean
            Dim dExp As Date
            Dim sCheckFile As String
            Dim nVol As Single
            Dim nCurLineVol As Single
            Dim sLineAdd As String

            Dim colTradeplan As SortedList(Of Date, Single())
            If mcolTradeplan.ContainsKey(sSymbol) Then
                colTradeplan = mcolTradeplan.Item(sSymbol)
            Else
                colTradeplan = New SortedList(Of Date, Single())
                mcolTradeplan.Add(sSymbol, colTradeplan)
            End If

            Dim sFile As String = mcolhistoryDates.Item(dCurDate)

            Dim sLoadFile As String = sFile
            ' With bCopyLocal the file is read from a copy under the application folder, and
            ' CopyToLocal returns that copy's path through sLoadFile.
            If bCopyLocal Then
                CopyToLocal(sFile, sLoadFile)
            End If
            rdr = New StreamReader(sLoadFile)

            Dim bfound As Boolean


            ' The result array is cached before the scan. The same array object is filled below,
            ' so the cached entry ends up holding the final bid and ask.
            If Not colTradeplan.ContainsKey(dCurDate) Then
                colTradeplan.Add(dCurDate, afData)
            End If

            While Not rdr.EndOfStream
                sLine = rdr.ReadLine
                ' The check follows ReadLine, so the last line of every file is never processed.
                If rdr.EndOfStream Then
                    'avoid libe ends in two bytes
                    Exit While
                End If
                If sLine.Length = 0 Then
                    GoTo LoopEnd
                End If
                asLine = sLine.Split(","c)

                ' An empty underlying turns off the column-1 filter. Otherwise the comparison
                ' ignores case and spaces around column 1.
                If sUnderLying.Length > 0 Then
                    If StrComp(sUnderLying, asLine(1).Trim, CompareMethod.Text) <> 0 Then
                        'not the intended underlying symbol so skip
                        GoTo LoopEnd
                    End If
                End If

                If asLine(0)(0) = "%"c Then
                    'check for % at the fist column and skip
                    GoTo LoopEnd
                End If

                ' A 21-character first column is an OSI symbol. ParseOptionSymbol fills the call
                ' flag, the expiration and the strike, with the strike landing in nCurLineVol. A
                ' strike match jumps past the letter-code decoding straight to the call and expiry
                ' checks.
                If asLine(0).Length = 21 Then
                    'reformattted file with uniformat symbols
                    'IBM  240216C00180000
                    Call modOptionsUtils.ParseOptionSymbol(asLine(0), bCall, Nothing, dExp, nCurLineVol)
                    If oContract.Contract.StrikePrice = nCurLineVol Then
                        GoTo ExpirationShortCutLoadData
                    Else
                        GoTo LoopEnd
                    End If
                Else
                    'search for Option IBM46615Q.XO,IBM051618Q00085000,0.00,0.00,200,0.00,0,0.00,85.00,7.50,7.70,0,261,261,1,0
                    nCurLineVol = ParseSingle(asLine(8))
                End If

                ' Rows in the other layout carry the strike in column 8. Only rows at the
                ' contract's exact strike go on.
                If oContract.Contract.StrikePrice <> nCurLineVol Then
                    GoTo LoopEnd
                End If

                ' In that layout, the second-to-last character of the first column is a letter
                ' code that gives call or put. That code and the last column are fed to
                ' ExpirationDate to rebuild the expiry.
                sCheckFile = asLine(0)(asLine(0).Length - 2)
                Dim nNum As Integer = ParseInt(asLine(asLine.Length - 1))
                bCall = IsCallLetterCode(sCheckFile(0))
                dExp = ExpirationDate(bCall, sCheckFile(0), nNum)

ExpirationShortCutLoadData:

                With oContract.Contract
                    If .Call <> bCall Then
                        GoTo LoopEnd
                    End If
                    If dExp <> .ExpirationDate Then
                        GoTo LoopEnd
                    End If
                End With
                ' Among rows that pass every filter, the highest volume in column 7 wins. Ties
                ' keep the earlier row, and because nVol starts at 0, a zero-volume row is never
                ' chosen. Bid and ask come from columns 9 and 10. Each new best row is also
                ' written to the output stream.
                If nVol < ParseInt(asLine(7)) Then
                    nVol = ParseInt(asLine(7))
                    afData(0) = ParseSingle(asLine(9))
                    afData(1) = ParseSingle(asLine(10))
                    sLineAdd = FormOutputline(dCurDate, oContract.Contract.Symbol, afData(0), afData(1), nVol)
                    Write(sLineAdd)
                    bfound = True
                End If
LoopEnd:

            End While
            ' With no matching row, a zero line is still written for this date.
            If Not bfound Then
                sLineAdd = FormOutputline(dCurDate, oContract.Contract.Symbol, afData(0), afData(1), nVol)
                Write(sLineAdd)
            End If
            rdr.Close()
            Return afData

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)
        Finally
            If rdr IsNot Nothing Then rdr.Close()
        End Try

    End Function


    ''' <summary>
    ''' On a hit, afdata is replaced by the cached array itself, so the caller receives the stored
    ''' object rather than a copy.
    ''' </summary>
    Private Function TradePlanContractExits(ByVal ocontract As IOptionContract, ByVal dDate As Date, ByRef afdata() As Single) As Boolean
        Dim colTradeplan As SortedList(Of Date, Single())
        Dim sSymbol As String = ocontract.Contract.Symbol
        If mcolTradeplan.ContainsKey(sSymbol) Then
            colTradeplan = mcolTradeplan.Item(sSymbol)
            If colTradeplan.ContainsKey(dDate) Then
                afdata = colTradeplan.Item(dDate)
                Return True
            End If
        End If
        Return False
    End Function

    'daily 
    '
    Public Function LoadOptionData(ByVal sUnderlying As String, ByVal dExpDate As Date, ByVal fStrike As Single, ByVal bCall As Boolean, ByVal nBars As Integer, ByVal bCopyLocal As Boolean, ByRef dEndDate As Date) As Single()()

        ' Returns nBars+1 daily bid and ask values for one contract, ending at the last trading
        ' day before expiry. One scan reads every contract of the underlying with that expiry into
        ' mcolBids and mcolAsks. Later calls for other strikes or types with the same underlying,
        ' expiry and nBars are then answered from the cache.
        Dim sEx As String = String.Empty

        Try

            ' Slot 0 holds the bid series and slot 1 the ask series, with index 0 as the newest
            ' bar. Both stay zero when the contract is not found.
            Dim afdata(1)() As Single


            dExpDate = dExpDate.Date

            Dim asLine() As String = Nothing

            Dim sLine As String
            Dim bFound As Boolean
            Dim bLineCall As Boolean
            Dim dExp As Date
            Dim afDate As Single()
            Dim nVol As Single
            Dim fStr As Single
            Dim sCheckFile As String
            Dim rdr As StreamReader
            'new call to load option with time series

            Dim afBid(nBars) As Single
            afdata(0) = afBid
            afBid = New Single(nBars) {}
            afdata(1) = afBid
            ' This is the key used to look up the requested contract in the caches; the scan
            ' builds its keys from each row the same way.
            Dim sSymbolOSI As String = modOptionsUtils.BuildOptionSymbolOSI(bCall, sUnderlying, dExpDate, fStrike)


            'check if data is already cached
            If StrComp(sUnderlying, msSymbol, CompareMethod.Text) = 0 Then
                ' A match on the underlying alone is not enough. A different bar count changes the
                ' array sizes, and a different expiry changes which rows are kept, so either
                ' forces a rebuild. Strike and call/put are left out of this test because the scan
                ' already stored every strike and type.
                If StrComp(sUnderlying, msSymbol, CompareMethod.Text) = 0 And (mnBars <> nBars Or mdExpDate <> dExpDate) Then
                    GoTo SymbolChaged
                End If
                If mcolBids.ContainsKey(sSymbolOSI) Then
                    afdata(0) = mcolBids.Item(sSymbolOSI)
                    afdata(1) = mcolAsks.Item(sSymbolOSI)
                    mfStrike = fStrike
                    mbCall = bCall
                End If

                ' On a cache hit, the end date comes from the scan that built the cache. A
                ' contract missing from the cache gets the zero arrays.
                dEndDate = mdEndDate
                Return afdata
            End If
SymbolChaged:
            'if not then relaod data and cache it
            mcolBids.Clear()
            mcolAsks.Clear()
            msSymbol = sUnderlying
            mnBars = nBars
            mfStrike = fStrike
            mbCall = bCall
            mbCopyLocal = bCopyLocal

            mdExpDate = dExpDate
            ' dEndDate starts as the expiry itself. It keeps that value when the day before expiry
            ' has a file; only the after-all-data fallback replaces it.
            dEndDate = dExpDate

            Dim nIndex As Integer
            Dim nStartIndex As Integer
            Dim nTradeIndex As Integer
            ' If the day before expiry has no file and is not after all the data, zero arrays are
            ' returned, and by then the caches have already been cleared.
            If Not GetEndIndexAndEndDate(dExpDate.AddDays(-1), dEndDate, nStartIndex) Then
                Return afdata
            End If
            mdEndDate = dEndDate


            'optimize for day range when no new files
            nIndex = 0
            ' nIndex counts bars filled, while nTradeIndex counts files stepped back from
            ' nStartIndex, and skipped files advance only nTradeIndex. For example, with nBars 2,
            ' start index 10 and file 9 a holiday, bars 0, 1 and 2 come from files 10, 8 and 7.
            ' There must be enough files before the start, or the position drops below zero and
            ' Keys throws.
            nTradeIndex = 0
            While nIndex <= nBars

                Dim dFileDate As Date = mcolhistoryDates.Keys(nStartIndex - nTradeIndex)

                'skip holidays
                If moDP.TradePeriodPC.IsHoliday(dFileDate.AddHours(9)) Then
                    ' Holidays are tested at 9:00 on the file date and do not use up a bar.
                    nTradeIndex += 1
                    Continue While
                End If

                Dim sFile As String = mcolhistoryDates.Item(dFileDate)

                If sFile.Length = 0 Then
                    'skip the blank file
                    nTradeIndex += 1
                    Continue While
                End If
                Dim sLoadFile As String
                If bCopyLocal Then
                    CopyToLocal(sFile, sLoadFile)
                Else
                    sLoadFile = sFile
                End If
                ' Per-file map from OSI symbol to the highest volume seen so far in that file.
                ' Each day therefore keeps only its highest-volume row per contract.
                Dim colVol As New Dictionary(Of String, Single)
                rdr = New StreamReader(sLoadFile)
                While Not rdr.EndOfStream
                    'set this to zero for each loop
                    Dim fBid As Single = 0.0
                    Dim fAsk As Single = 0.0
                    sLine = rdr.ReadLine
                    ' As in the single-date scan, the final line of each file is skipped.
                    If rdr.EndOfStream Then
                        Exit While
                    End If
                    If sLine.Length = 0 Then
                        Continue While
                    End If
                    asLine = sLine.Split(","c)

                    If sUnderlying.Length > 0 Then
                        If StrComp(sUnderlying, asLine(1).Trim, CompareMethod.Text) <> 0 Then
                            'not the intended underlying symbol so skip
                            Continue While
                        End If
                    End If

                    If asLine(0)(0) = "%"c Then
                        Continue While      'check for % at the fist column and skip 
                    End If
                    ' OSI symbols are parsed directly. Other rows decode call/put and expiry from
                    ' the letter code and the last column, as in the single-date load.
                    If asLine(0).Length = 21 Then
                        Call modOptionsUtils.ParseOptionSymbol(asLine(0), bLineCall, Nothing, dExp, fStr)
                    Else
                        'search for Option IBM46615Q.XO,IBM051618Q00085000,0.00,0.00,200,0.00,0,0.00,85.00,7.50,7.70,0,261,261,1,0
                        sCheckFile = asLine(0)(asLine(0).Length - 2)
                        Dim nNum As Integer = ParseInt(asLine(asLine.Length - 1))
                        bLineCall = IsCallLetterCode(sCheckFile(0))
                        dExp = ExpirationDate(bLineCall, sCheckFile(0), nNum)
                    End If
                    ' Only the requested expiry is kept, but every strike and both types pass, and
                    ' that is what fills the cache for other contracts.
                    If dExp <> dExpDate Then

                        Continue While
                    End If

                    ' The strike always comes from column 8, even for OSI rows. It is combined
                    ' with the row's type and expiry to form the cache key.
                    fStr = ParseSingle(asLine(8))
                    Dim sSymbolOSIadd As String = modOptionsUtils.BuildOptionSymbolOSI(bLineCall, sUnderlying, dExp, fStr)
                    ' TryGetValue leaves nVol at 0 for a symbol not yet seen in this file.
                    colVol.TryGetValue(sSymbolOSIadd, nVol)
                    If nVol < ParseInt(asLine(7)) Then
                        nVol = ParseInt(asLine(7))
                        colVol(sSymbolOSIadd) = nVol
                        fBid = ParseSingle(asLine(9))
                        fAsk = ParseSingle(asLine(10))
                        Dim sLineAdd As String = FormOutputline(dFileDate, sSymbolOSIadd, fBid, fAsk, nVol)
                        Write(sLineAdd)

                        bFound = True

                        ' Arrays are created with nBars+1 zeros the first time a symbol appears. A
                        ' day on which the symbol has no row leaves that bar at zero.
                        If mcolBids.ContainsKey(sSymbolOSIadd) Then
                            afDate = mcolBids.Item(sSymbolOSIadd)
                            afDate(nIndex) = fBid
                        Else
                            afDate = New Single(nBars) {}
                            afDate(nIndex) = fBid
                            mcolBids.Add(sSymbolOSIadd, afDate)
                        End If

                        If mcolAsks.ContainsKey(sSymbolOSIadd) Then
                            afDate = mcolAsks.Item(sSymbolOSIadd)
                            afDate(nIndex) = fAsk
                        Else
                            afDate = New Single(nBars) {}
                            afDate(nIndex) = fAsk
                            mcolAsks.Add(sSymbolOSIadd, afDate)
                        End If

                    End If
                    If Not bFound Then
                        Dim sLineAdd As String = FormOutputline(dFileDate, sSymbolOSIadd, fBid, fAsk, nVol)
                        Write(sLineAdd)
                    End If
                End While
                ' nIndex advances even when nothing in this file matched, which leaves that bar
                ' zero for every symbol.
                rdr.Close()
                nIndex += 1
                nTradeIndex += 1

            End While

            rdr.Close()
            ' Only the requested contract's arrays are returned; every other contract stays cached
            ' for later calls.
            If mcolBids.ContainsKey(sSymbolOSI) Then
                afdata(0) = mcolBids.Item(sSymbolOSI)
                afdata(1) = mcolAsks.Item(sSymbolOSI)
            End If
            Return afdata

        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)
        End Try

    End Function

    ''' <summary>
    ''' Copies a raw file into optionTest under the application folder and returns the copy's path
    ''' in sNewFile. An existing copy with the same name is reused without comparing contents, so a
    ''' changed source is not picked up.
    ''' </summary>
    Private Sub CopyToLocal(ByVal sFile As String, ByRef sNewFile As String)

        If Not Directory.Exists(AppPath() & "\optionTest") Then
            Directory.CreateDirectory(AppPath() & "\optionTest")
        End If
        sNewFile = AppPath() & "\optionTest\" & Path.GetFileName(sFile)
        If Not File.Exists(sNewFile) Then
            File.Copy(sFile, sNewFile)
        End If
    End Sub

    ''' <summary>
    ''' When a file exists for dCheckDate, nIndex is its position and dEndDate is left as the caller
    ''' set it. When the date lies after the newest file, the newest file is used instead. Any other
    ''' missing date returns False.
    ''' </summary>
    Private Function GetEndIndexAndEndDate(ByVal dCheckDate As Date, ByRef dEndDate As Date, ByRef nIndex As Integer) As Boolean

        nIndex = FindStartIndex(dCheckDate)
        If nIndex = -1 Then
            If dCheckDate > mcolhistoryDates.Keys(mcolhistoryDates.Count - 1) Then
                nIndex = mcolhistoryDates.Count - 1
                dEndDate = mcolhistoryDates.Keys(mcolhistoryDates.Count - 1)
                ' A holiday on the newest file moves the end to the second-newest file, which
                ' requires at least two files.
                If moDP.TradePeriodPC.IsHoliday(dEndDate) Then
                    'find the last valid business date
                    dEndDate = mcolhistoryDates.Keys(mcolhistoryDates.Count - 2)
                    moDP.TradePeriodPC.IsHoliday(dEndDate)

                    nIndex = nIndex - 1
                End If
            Else
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Uses Single.Parse under the current culture and maps empty text to 0. If the catch filter
    ''' accepts a parse error, the error is logged and the function ends without Return, so the
    ''' caller also gets 0.
    ''' </summary>
    Public Shared Function ParseSingle(ByVal s As String) As Single

        Dim sEx As String = String.Empty

        Try
            If s.Length = 0 Then
                Return 0
            End If
            Return Single.Parse(s)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)

        End Try

    End Function
    ''' <summary>
    ''' Integer counterpart of ParseSingle: empty text gives 0, and a parse error that the filter
    ''' accepts is logged and falls through to 0.
    ''' </summary>
    Public Shared Function ParseInt(ByVal s As String) As Integer

        Dim sEx As String = String.Empty

        Try
            If s.Length = 0 Then
                Return 0
            End If
            Return Integer.Parse(s)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)

        End Try
    End Function
    ''' <summary>
    ''' Returns the position of the exact date among the sorted history keys, or -1 when no file
    ''' exists for that date.
    ''' </summary>
    Private Function FindStartIndex(ByVal dStartDate As Date) As Integer
        If mcolhistoryDates.ContainsKey(dStartDate) = False Then
            Return -1
        End If
        Dim nIndex As Integer
        For nIndex = 0 To mcolhistoryDates.Count - 1
            If mcolhistoryDates.Keys(nIndex) = dStartDate Then
                Return nIndex
            End If
        Next nIndex
        Return -1
    End Function

    Public mnPlanIndex As Integer
    ''' <summary>
    ''' The writer and reader share one FileStream on the output file, opened by OpenWriteStream.
    ''' </summary>
    Private moWriter As StreamWriter
    Private msOutputPath As String
    Private moReader As StreamReader


    'indexed File implementation
    Dim mColIndex As New SortedList(Of String, StringCollection)

    ''' <summary>
    ''' Opens optionTestIndex under the application folder, creating the folder and the file as
    ''' needed. An existing file is positioned at its end so that new lines are appended. Write,
    ''' FindLines and CloseStream all need this stream open.
    ''' </summary>
    Public Sub OpenWriteStream(ByVal sSymbol As String)
        Dim sEx As String = String.Empty

        Try


            msOutputPath = AppPath() & "\optionTestIndex"
            Dim sPath As String = msOutputPath & "\" & sSymbol & ".txt"
            Dim fileStream As Stream
            If Not Directory.Exists(msOutputPath) Then
                Directory.CreateDirectory(msOutputPath)
            End If
            If Not File.Exists(sPath) Then
                fileStream = File.Create(sPath)
            Else
                fileStream = New FileStream(sPath, FileMode.Open)
                fileStream.Seek(0, SeekOrigin.End)
            End If


            moWriter = New StreamWriter(fileStream)
            moReader = New StreamReader(fileStream)

            ' The cached line lookups belong to the previously opened file, so they are dropped
            ' here.
            mColIndex.Clear()
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)

        End Try
    End Sub


    ''' <summary>
    ''' Closing the writer flushes its buffered lines; until then, lines passed to Write may not be
    ''' on disk.
    ''' </summary>
    Public Sub CloseStream()
        Dim sEx As String = String.Empty

        Try
            moWriter.Close()
            moReader.Close()
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)

        End Try

    End Sub

    ''' <summary>
    ''' Needs moWriter to have been set by OpenWriteStream.
    ''' </summary>
    Public Sub Write(ByVal sLine As String)
        Dim sEx As String = String.Empty

        Try
            moWriter.WriteLine(sLine)
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)

        End Try
    End Sub

    ''' <summary>
    ''' Produces lines of the form symbol, short date, bid, ask, volume. LoadDataFromIndexFile reads
    ''' this layout back, with the date in column 1, bid in column 2 and ask in column 3. Both sides
    ''' use the current culture's date and number formats.
    ''' </summary>
    Private Function FormOutputline(ByVal dDate As Date, ByVal sOSI As String, ByVal fbid As Single, ByVal fAsk As Single, ByVal fVol As Single) As String
        Return (sOSI & "," & dDate.ToShortDateString & "," & fbid & "," & fAsk & "," & fVol)
    End Function

    ''' <summary>
    ''' Checks for the output file of msSymbol in msOutputPath, which only OpenWriteStream sets.
    ''' </summary>
    Private Function ExitsIndexFile() As Boolean

        Dim sPath As String = msOutputPath & "\" & msSymbol & ".txt"
        Return File.Exists(sPath)
    End Function

    ''' <summary>
    ''' Returns output-file lines that contain sOSI anywhere in the text, so a symbol that appears
    ''' inside a longer one also matches. Results are memoized per sOSI in mColIndex.
    ''' </summary>
    Private Function FindLines(ByVal sOSI As String, ByVal sSymbol As String) As StringCollection
        Dim scoll As New StringCollection
        If mColIndex.ContainsKey(sOSI) Then
            Return mColIndex.Item(sOSI)
        End If

        ' The reader restarts from the beginning of the file each time, while the writer keeps
        ' appending at the end.
        moReader.BaseStream.Position = 0
        Dim sline As String = moReader.ReadLine
        While sline IsNot Nothing
            If sline.IndexOf(sOSI) >= 0 Then
                scoll.Add(sline)
            End If
            sline = moReader.ReadLine
        End While

        ' Empty results are cached too, so a symbol that was not found is not searched for again
        ' until OpenWriteStream clears the cache.
        mColIndex.Add(sOSI, scoll)
        Return scoll

    End Function

    ''' <summary>
    ''' Single-date lookup with fallbacks: the indexed per-contract file first, then output-file
    ''' lines for the contract symbol, then the raw scan. The raw scan writes new lines, but
    ''' FindLines keeps its cached result for the symbol. Those new lines are therefore not seen
    ''' until OpenWriteStream clears the cache.
    ''' </summary>
    Public Function LoadOptionDataEX(ByVal sUnderLying As String, ByVal oContract As IOptionContract, ByVal dCurDate As Date, ByVal bCopyLocal As Boolean, ByRef dEndDate As Date) As Single()
        Dim sEx As String = String.Empty

        Try
            Dim afIV(1) As Single

            ' LoadSymbol returns False only when the underlying is not listed in Index.txt. For a
            ' listed underlying its answer is final, even if it is zero.
            If LoadSymbol(sUnderLying, oContract.Contract, dCurDate, afIV(0), afIV(1)) Then
                Return afIV
            Else
                Dim scoll As StringCollection = FindLines(oContract.Contract.Symbol, sUnderLying)
                Dim bfound As Boolean
                If scoll Is Nothing OrElse scoll.Count = 0 Then
                    Return LoadOptionData(sUnderLying, oContract, dCurDate, bCopyLocal, dEndDate)
                Else
                    afIV = LoadDataFromIndexFile(dCurDate, scoll, bfound)
                    If bfound Then
                        Return afIV
                    Else
                        Return LoadOptionData(sUnderLying, oContract, dCurDate, bCopyLocal, dEndDate)
                    End If
                End If
            End If
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)
        End Try

    End Function
    'daily 
    Public Function LoadOptionDataEX(ByVal sUnderlying As String, ByVal dExpDate As Date, ByVal fStrike As Single, ByVal bCall As Boolean, ByVal nBars As Integer, ByVal bCopyLocal As Boolean, ByRef dEndDate As Date) As Single()()
        ' Series lookup: the indexed per-contract file is used when the underlying is listed, and
        ' the raw series scan otherwise.
        Dim sEx As String = String.Empty

        Try
            Dim afdata(1)() As Single
            ' LoadSymbol finds the per-contract file by the OSI symbol, so it is stored in the
            ' option object.
            Dim oOption As IOption = New COption
            oOption.Call = bCall
            oOption.ExpirationDate = dExpDate
            oOption.StrikePrice = fStrike
            oOption.UnderlyingSymbol = sUnderlying
            oOption.Symbol = modOptionsUtils.BuildOptionSymbolOSI(bCall, sUnderlying, dExpDate, fStrike)
            ' On success, the same cache-key fields as the raw series load are recorded, but
            ' msSymbol is not changed here.
            If LoadSymbol(sUnderlying, oOption, nBars, dEndDate, afdata) Then
                mnBars = nBars
                mfStrike = fStrike
                mbCall = bCall
                mbCopyLocal = bCopyLocal
                mdExpDate = dExpDate
                Return afdata
            Else
                Return LoadOptionData(sUnderlying, dExpDate, fStrike, bCall, nBars, bCopyLocal, dEndDate)
            End If
        Catch ex As Exception When FilterNativeException(GetExceptionPointers(), sEx)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sEx, False)
        End Try

    End Function
    ''' <summary>
    ''' Builds nBars+1 daily bid and ask values from output-file lines, stepping back one calendar
    ''' day per bar from the adjusted end date. oLines must be in ascending date order because lines
    ''' are read back by position. oData only supplies the line count, and a repeated date makes its
    ''' Add throw.
    ''' </summary>
    Private Function LoadDataFromIndexFile(ByVal nBars As Integer, ByVal dExpDate As Date, ByVal oLines As StringCollection, ByVal sOption As String, ByRef bFound As Boolean, ByRef dEndDate As Date) As Single()()

        Dim afdata(1)() As Single
        Dim afBid(nBars) As Single
        afdata(0) = afBid
        afBid = New Single(nBars) {}
        afdata(1) = afBid
        Dim oData As New SortedList(Of Date, Single())(oLines.Count)

        Dim oEnumerator As StringEnumerator = oLines.GetEnumerator
        Dim sLine As String
        Dim asLine() As String
        While oEnumerator.MoveNext
            sLine = oEnumerator.Current
            asLine = sLine.Split(New Char() {","})
            oData.Add(CDate(asLine(1)), New Single() {CSng(asLine(2)), CSng(asLine(3))})
        End While
        dEndDate = dExpDate
        'adjust end date
        Dim nEndIndex As Integer
        If Not GetEndIndexAndEndDate(dExpDate.AddDays(-1), dEndDate, nEndIndex) Then
            Return afdata
        End If

        bFound = False
        Dim nCountIndex As Integer
        Dim nDay As Integer
        Dim dDate As Date = dEndDate
        ' For example, take nBars 2, end date D, and lines for D and D-2. Bar 0 takes D. The D-2
        ' line is earlier than D-1, so bar 1 stays zero as a dummy day. Bar 2 takes D-2, nDay
        ' reaches 3, and bFound becomes True. Lines dated after the current day are skipped.
        For nCountIndex = oData.Count - 1 To 0 Step -1
            asLine = oLines.Item(nCountIndex).Split(New Char() {","})
            If CDate(asLine(1)) = dDate Then
                afdata(0)(nDay) = ParseSingle(asLine(2))
                afdata(1)(nDay) = ParseSingle(asLine(3))
                nDay += 1
                If nDay > nBars Then
                    bFound = True
                    Exit For
                End If
                dDate = dDate.AddDays(-1)
            ElseIf CDate(asLine(1)) < dDate Then
                'create a dummy day
                dDate = dDate.AddDays(-1)
                ' Incrementing the counter cancels the loop's Step -1, so the same line is
                ' compared again against the earlier day.
                nCountIndex += 1
                nDay += 1
            ElseIf CDate(asLine(1)) > dDate Then
                'skip the day
            End If
        Next
        Return afdata
    End Function

    ''' <summary>
    ''' Returns bid and ask from the first line whose date column equals dCurDate, with bFound set
    ''' to True; otherwise it returns zeros. Dates are compared after CDate under the current
    ''' culture, which matches the short date written by FormOutputline.
    ''' </summary>
    Private Function LoadDataFromIndexFile(ByVal dCurDate As Date, ByVal oLines As StringCollection, ByRef bFound As Boolean) As Single()
        Dim afIV(1) As Single
        bFound = False
        dCurDate = dCurDate.Date
        Dim oEnumerator As StringEnumerator = oLines.GetEnumerator
        Dim sLine As String
        Dim asLine() As String
        While oEnumerator.MoveNext
            sLine = oEnumerator.Current
            asLine = sLine.Split(New Char() {","})
            If dCurDate = CDate(asLine(1)) Then
                afIV(0) = ParseSingle(asLine(2))
                afIV(1) = ParseSingle(asLine(3))
                bFound = True
                Exit While
            End If
        End While
        Return afIV
    End Function


    ''' <summary>
    ''' Fills nBars+1 daily bid and ask values from
    ''' msIndexRoot\&lt;underlying&gt;\&lt;symbol&gt;.txt. It returns False only for an underlying
    ''' missing from Index.txt. A missing file returns True with zero arrays and dEndDate set to
    ''' mdLastDate, so the caller does not fall back to the raw scan.
    ''' </summary>
    Private Function LoadSymbol(ByVal sUnderlying As String, ByVal oOption As IOption, ByVal nBars As Integer, ByRef dEndDate As Date, ByRef afData()() As Single) As Boolean

        If mColIndexedSymbols.Contains(sUnderlying) = False Then
            Return False
        End If

        Dim bFirst As Boolean
        Dim dBD As Date
        Dim nIndex, nfColpos As Integer
        Dim rdr As StreamReader
        Dim sLine As String
        Dim sssUnderlying As String = msIndexRoot & "\" & sUnderlying

        Dim afBid(nBars) As Single
        ' Slot 0 is bid and slot 1 is ask. Both arrays start as zeros, so the order in which they
        ' are created does not matter.
        afData(1) = afBid

        afBid = New Single(nBars) {}
        afData(0) = afBid

        Dim sSymbol As String = oOption.Symbol

        If IO.File.Exists(sssUnderlying & "\" & sSymbol & ".txt") = False Then
            dEndDate = mdLastDate
            Return True
        End If

        ' The file is read only when its symbol differs, ignoring case, from the one loaded last.
        ' mColData and msOption are shared with the single-date overload.
        If msOption Is Nothing OrElse StrComp(msOption, sSymbol, CompareMethod.Text) <> 0 Then
            mColData = New SortedList(Of Date, String)(1000)
            rdr = New StreamReader(sssUnderlying & "\" & sSymbol & ".txt")
            sLine = rdr.ReadLine
            ' The first line is read before the loop, and EndOfStream is tested before each line
            ' is stored. As a result, the last line of the file is never stored, and an empty file
            ' stores nothing.
            While Not rdr.EndOfStream
                nfColpos = sLine.LastIndexOf(","c)
                ' The last comma-separated field is the date, converted from text under the
                ' current culture because Option Strict is Off. The rest of the line is stored,
                ' and a repeated date makes Add throw.
                dBD = sLine.Substring(nfColpos + 1, sLine.Length - nfColpos - 1)
                'make this symbol like daily dates 5/18/2018 12:00 am
                mColData.Add(dBD, sLine.Substring(0, nfColpos))
                sLine = rdr.ReadLine
            End While
            rdr.Close()
            msOption = sSymbol
        End If

        'get the end date
        dEndDate = oOption.ExpirationDate
        ' dEndDate defaults to the day before expiry. It is replaced by the newest stored date
        ' before expiry that is not a holiday.
        dBD = oOption.ExpirationDate.AddDays(-1)
        dEndDate = dBD

        Dim fBidFill, fAskFill As Single
        Dim nDay As Integer = 0

        ' Stored dates are walked from newest to oldest, skipping dates on or after expiry and
        ' holidays. Only dates present in the file fill bars, so missing days leave no zero gaps
        ' here, unlike the walk over the output file.
        For nIndex = mColData.Count - 1 To 0 Step -1
            dBD = mColData.Keys(nIndex)

            If dBD >= oOption.ExpirationDate Then Continue For

            If moDP.TradePeriodPC.IsHoliday(dBD.AddHours(9)) Then
                Continue For
            End If


            If mColData.ContainsKey(dBD) Then
                If Not bFirst Then
                    dEndDate = dBD
                    bFirst = True
                End If

                ' nDay runs from 0 to nBars, so the loop stops once nBars+1 bars are filled.
                If nDay > nBars Then
                    Exit For
                End If

                ' The 0, 0 and Nothing arguments are passed ByRef as temporaries, so only bid and
                ' ask come back.
                GetVolStrikeSymbol(mColData.Item(dBD), 0, 0, Nothing, fBidFill, fAskFill)

                afData(0)(nDay) = fBidFill
                afData(1)(nDay) = fAskFill
                nDay += 1
            End If
        Next
        Return True
    End Function


    ''' <summary>
    ''' Date-keyed lines of the last loaded per-contract file, with the trailing date field removed;
    ''' msOption names that file's symbol.
    ''' </summary>
    Dim mColData As SortedList(Of Date, String)
    Private msOption As String

    ''' <summary>
    ''' Single-date form of the per-contract lookup, sharing the file cache with the series form. It
    ''' returns False only for an unlisted underlying. Otherwise it returns True, with zeros when
    ''' the file or the date is missing.
    ''' </summary>
    Private Function LoadSymbol(ByVal sUnderlying As String, ByVal oOption As IOption, ByVal dCurDate As Date, ByRef fBid As Single, ByRef fAsk As Single) As Boolean


        If mColIndexedSymbols.Contains(sUnderlying) = False Then
            Return False
        End If
        Dim rdr As StreamReader
        Dim dBD As Date
        Dim nfColpos As Integer
        Dim sLine As String
        Dim sssUnderlying As String = msIndexRoot & "\" & sUnderlying
        Dim sSymbol As String = oOption.Symbol

        If IO.File.Exists(sssUnderlying & "\" & sSymbol & ".txt") = False Then
            fBid = 0
            fAsk = 0
            Return True
        End If

        If msOption Is Nothing OrElse StrComp(msOption, sSymbol, CompareMethod.Text) <> 0 Then
            mColData = New SortedList(Of Date, String)(1000)
            rdr = New StreamReader(sssUnderlying & "\" & sSymbol & ".txt")
            sLine = rdr.ReadLine
            While Not rdr.EndOfStream
                nfColpos = sLine.LastIndexOf(","c)
                dBD = sLine.Substring(nfColpos + 1, sLine.Length - nfColpos - 1)
                'make this symbol like daily dates 5/18/2018 12:00 am
                mColData.Add(dBD, sLine.Substring(0, nfColpos))
                sLine = rdr.ReadLine
            End While
            rdr.Close()
            msOption = sSymbol
        End If

        ' Exact date lookup; a missing date gives zero bid and ask, and the method still returns
        ' True.
        dBD = dCurDate.Date
        If mColData.ContainsKey(dBD) Then
            GetVolStrikeSymbol(mColData.Item(dBD), 0, 0, Nothing, fBid, fAsk)
        Else
            fBid = 0
            fAsk = 0
        End If

        Return True
    End Function

    ''' <summary>
    ''' Pulls fields from a stored line by walking its commas instead of splitting it. Strike,
    ''' volume and symbol reach only those callers that pass variables for them.
    ''' </summary>
    Private Sub GetVolStrikeSymbol(ByVal sLine As String, ByRef fStrike As Single, ByRef fVol As Single, ByRef sSymbol As String, ByRef fBid As Single, ByRef fAsk As Single)

        Dim nIndex As Integer
        Dim nCount As Integer = 0
        Dim nIndex2 As Integer
        nIndex = sLine.IndexOf(","c, 0)
        ' nCount is the number of commas passed, so the text after comma k is column k of a split:
        ' 1 is the symbol, 7 volume, 8 strike, 9 bid and 10 ask, matching the raw-file columns.
        ' Each of these fields needs a comma after it; otherwise nIndex2 is -1 and Substring
        ' throws. A line that starts with a comma stops at once.
        While nIndex > 0
            nCount += 1
            nIndex2 = sLine.IndexOf(","c, nIndex + 1)
            If nCount = 1 Then
                sSymbol = sLine.Substring(nIndex + 1, nIndex2 - nIndex - 1)
            ElseIf nCount = 7 Then
                fVol = ParseSingle(sLine.Substring(nIndex + 1, nIndex2 - nIndex - 1))
            ElseIf nCount = 8 Then
                fStrike = ParseSingle(sLine.Substring(nIndex + 1, nIndex2 - nIndex - 1))
            ElseIf nCount = 9 Then
                fBid = ParseSingle(sLine.Substring(nIndex + 1, nIndex2 - nIndex - 1))
            ElseIf nCount = 10 Then
                fAsk = ParseSingle(sLine.Substring(nIndex + 1, nIndex2 - nIndex - 1))
            ElseIf nCount > 10 Then
                Exit While
            End If
            nIndex = nIndex2
        End While


    End Sub

End Class
