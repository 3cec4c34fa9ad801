Option Explicit On

Imports DrasaDex

' A symbol's row of the symbols database.
Public Structure TypeHistoryInfo
    Public tSymbol As TypeSymbol
    Public dLastDate As Date
End Structure

Public Structure TypeQuote
    Public fOpen As Single
    Public fHigh As Single
    Public fLow As Single
    Public fClose As Single
    Public fVolume As Single

    ''' <summary>
    ''' TypeQuote is a value type, so this writes all five fields in place only when called on the
    ''' stored element itself, as in atBars(i).tQuote.SetQuote. Called on a copy, it changes only
    ''' that copy.
    ''' </summary>
    Public Sub SetQuote(ByVal fNewOpen As Single, ByVal fNewHigh As Single, ByVal fNewLow As Single, ByVal fNewClose As Single, ByVal fNewVolume As Single)
        fOpen = fNewOpen : fHigh = fNewHigh : fLow = fNewLow : fClose = fNewClose : fVolume = fNewVolume
    End Sub
End Structure

Public Structure TypeBar
    Public dDate As Date
    Public tQuote As TypeQuote
End Structure

' A fundamental field that scans can use: a column of the symbols database.
Public Structure TypeOmniField
    Public sField As String
    Public sCaption As String
End Structure

Public Enum enuOmniScanStatus
    enuNotInstalled
    enuJustInstalled
    enuNotEntitled
    enuOK
End Enum

Public Enum enuCriteriaRuleType
    enuFundamentalSQL
    enuTechnicalFormula
End Enum

' One rule of a scan: an SQL condition over the symbols database or a technical formula over the bars.
Public Class CCriteriaRule
    Public RuleText As String
    Public FieldName As String
    Public RuleType As enuCriteriaRuleType

    Public Sub New(ByVal sRuleText As String, ByVal sFieldName As String, ByVal nRuleType As enuCriteriaRuleType)
        RuleText = sRuleText
        FieldName = sFieldName
        RuleType = nRuleType
    End Sub
End Class

' A symbol handed to the callers of the group functions.
Public Class CNSSymbol
    Public Symbol As String
    Public Country As String
    Public Exchange As String
    Public SymbolType As enuSymbolType

    ''' <summary>
    ''' This is a method, not a constructor, so the fields stay Nothing and zero until a caller runs
    ''' it after New.
    ''' </summary>
    Public Sub Initialize(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType)
        Symbol = sSymbol
        Country = sCountry
        Exchange = sExchange
        SymbolType = nSymbolType
    End Sub
End Class

' The fundamentals series read lately, each kept with the history stamp it was read under.
Public Class CFundamentalDataCache

    ''' <summary>
    ''' Each key maps to the history stamp the data was read under and the data array. One
    ''' dictionary holds both the Single and the Date arrays, typed as Object.
    ''' </summary>
    Private ReadOnly mcolData As New Dictionary(Of String, KeyValuePair(Of Date, Object))

    ''' <summary>
    ''' Symbol, country and exchange are upper-cased, so they match regardless of case; the field
    ''' name keeps its case. Dates go in as ticks. A Nothing date array and an empty one both give
    ''' an empty segment, so they share a key. For example, "ibm", "us", "", type value 1, "PE",
    ''' Nothing, 10 gives "IBM|US||1|PE||10".
    ''' </summary>
    Private Shared Function Key(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sField As String, ByVal adDates() As Date, ByVal nNumRec As Integer) As String
        Dim sDates As String = If(adDates Is Nothing, "", String.Join(",", adDates.Select(Function(d) d.Ticks)))
        Return String.Join("|", sSymbol.ToUpperInvariant, sCountry.ToUpperInvariant, sExchange.ToUpperInvariant, CInt(nSymbolType), sField, sDates, nNumRec)
    End Function

    ''' <summary>
    ''' On a miss this returns Nothing and leaves the caller's dtHistDate as it was. On a hit it
    ''' returns the stored stamp with the data.
    ''' </summary>
    Private Function GetData(ByVal sKey As String, ByRef dtHistDate As Date) As Object
        Dim kv As KeyValuePair(Of Date, Object)
        If Not mcolData.TryGetValue(sKey, kv) Then Return Nothing
        dtHistDate = kv.Key
        Return kv.Value
    End Function

    Public Function GetDataArraySingle(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sField As String, ByVal adDates() As Date, ByVal nNumRec As Integer, ByRef dtHistDate As Date) As Single()
        ' The key does not include the array's element type. If a Date array was stored under the
        ' same arguments, TryCast gives Nothing, as on a miss.
        Return TryCast(GetData(Key(sSymbol, sCountry, sExchange, nSymbolType, sField, adDates, nNumRec), dtHistDate), Single())
    End Function

    Public Function GetDataArrayDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sField As String, ByVal adDates() As Date, ByVal nNumRec As Integer, ByRef dtHistDate As Date) As Date()
        Return TryCast(GetData(Key(sSymbol, sCountry, sExchange, nSymbolType, sField, adDates, nNumRec), dtHistDate), Date())
    End Function

    Public Sub AddDataArraySingle(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sField As String, ByVal adDates() As Date, ByVal nNumRec As Integer, ByVal afData() As Single, ByVal dtHistDate As Date)
        ' The indexer replaces any entry with the same key, including one added by
        ' AddDataArrayDate. The caller's array object itself is stored, so later changes to it
        ' show through the cache.
        mcolData(Key(sSymbol, sCountry, sExchange, nSymbolType, sField, adDates, nNumRec)) = New KeyValuePair(Of Date, Object)(dtHistDate, afData)
    End Sub

    Public Sub AddDataArrayDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As enuSymbolType, ByVal sField As String, ByVal adDates() As Date, ByVal nNumRec As Integer, ByVal adData() As Date, ByVal dtHistDate As Date)
        mcolData(Key(sSymbol, sCountry, sExchange, nSymbolType, sField, adDates, nNumRec)) = New KeyValuePair(Of Date, Object)(dtHistDate, adData)
    End Sub

    Public Sub Reset()
        ' This drops every series and stamp at once. Later Get calls miss until the data is added
        ' again.
        mcolData.Clear()
    End Sub

End Class
