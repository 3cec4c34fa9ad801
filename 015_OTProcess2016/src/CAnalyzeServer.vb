Option Strict Off
Option Explicit On

Imports DrasaDex
Imports OTUtility2016

' The analysis server (goAnalyzeServer): one CAnalyze a symbol, shared by reference count, and the
' symbol's stored backtest dates.
<ComClass(CAnalyzeServerClassID, CAnalyzeServerInterfaceID)>
Public Class CAnalyzeServer

    ''' <summary>
    ''' One CAnalyze per Key, case-insensitive; the dictionary is also the lock that GetReference,
    ''' FreeReference and CheckAnalyzeStatus share.
    ''' </summary>
    Private ReadOnly mcolAnalyze As New Dictionary(Of String, CAnalyze)(StringComparer.OrdinalIgnoreCase)
    ''' <summary>
    ''' Keyed by field and symbol only, as in "BTEnd|IBM", so the date is shared by every country,
    ''' exchange and type of that symbol.
    ''' </summary>
    Private ReadOnly mcolDates As New Dictionary(Of String, Date)(StringComparer.OrdinalIgnoreCase)

    Private Shared Function Key(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType) As String
        ' For example, ("ibm", "US", "NYSE", type n) gives "ibm|US|NYSE|n", which the ignore-case
        ' comparer matches with "IBM|us|nyse|n".
        Return sSymbol & "|" & sCountry & "|" & sExchange & "|" & CInt(nSymbolType)
    End Function

    ' The symbol's analysis, made on first request; each call holds one reference, given back by FreeReference.
    Public Function GetReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal oNotify As IOTAnalyzeNotify) As CAnalyze
        Dim oAnalyze As CAnalyze = Nothing
        SyncLock mcolAnalyze
            If Not mcolAnalyze.TryGetValue(Key(sSymbol, sCountry, sExchange, nSymbolType), oAnalyze) Then
                oAnalyze = New CAnalyze(sSymbol, sCountry, sExchange, nSymbolType)
                mcolAnalyze.Add(Key(sSymbol, sCountry, sExchange, nSymbolType), oAnalyze)
            End If
        End SyncLock
        ' The reference is added for a new and for a found analysis alike, so each GetReference
        ' call needs one FreeReference with the same oNotify.
        oAnalyze.AddReference(oNotify)
        Return oAnalyze
    End Function

    Public Sub FreeReference(ByVal oAnalyze As IAnalyze, ByVal oNotify As IOTAnalyzeNotify)
        If oAnalyze Is Nothing Then Exit Sub
        oAnalyze.FreeReference(oNotify)
        ' While other holders remain, the analysis stays shared. At zero it leaves the dictionary
        ' under the key rebuilt from its own properties, then is destroyed.
        If oAnalyze.ReferenceCount > 0 Then Exit Sub
        SyncLock mcolAnalyze
            mcolAnalyze.Remove(Key(oAnalyze.Symbol, oAnalyze.Country, oAnalyze.Exchange, oAnalyze.SymbolType))
        End SyncLock
        oAnalyze.Destroy()
    End Sub

    ' A date kept for the symbol (BTRunDate, BTEnd ...), dDefault when none is.
    Public Function GetDateField(ByVal sField As String, ByVal sSymbol As String, ByVal dDefault As Date) As Date
        Dim dDate As Date
        SyncLock mcolDates
            ' Returning inside SyncLock still releases the lock.
            If mcolDates.TryGetValue(sField & "|" & sSymbol, dDate) Then Return dDate
        End SyncLock
        Return dDefault
    End Function

    Public Sub SetDateField(ByVal sField As String, ByVal sSymbol As String, ByVal dDate As Date)
        SyncLock mcolDates
            ' The indexer adds a new entry or overwrites an existing one.
            mcolDates(sField & "|" & sSymbol) = dDate
        End SyncLock
    End Sub

    ' Runs the analyses that need it (nPeriodicity -100: every period; nMax -1: all symbols).
    Public Sub CheckAnalyzeStatus(ByVal nPeriodicity As Integer, ByVal nMax As Integer)
        Dim colAnalyze As List(Of CAnalyze)
        SyncLock mcolAnalyze
            ' A snapshot, so the analyses run outside the lock, and references taken or freed
            ' meanwhile don't change this pass.
            colAnalyze = New List(Of CAnalyze)(mcolAnalyze.Values)
        End SyncLock
        For Each oAnalyze As CAnalyze In colAnalyze
            ' nMax counts analyses run, not visited. With 2, the loop stops after the second
            ' RunAnalysis; with -1 it only goes further negative, so it never stops early.
            If nMax = 0 Then Exit For
            If oAnalyze.NeedToTest() Then
                oAnalyze.RunAnalysis(False, False, enuNeuralNetworkPass.enuAnalyze, False)
                nMax -= 1
            End If
        Next
    End Sub

End Class
