''' <summary>
''' Holds one symbol's identity, its pattern result array and a table of per-pattern analysis dates
''' keyed by pattern name. SaveAnalysisStats creates or updates an entry, GetStatInfo reads one back
''' through ByRef dates, DeleteStat drops it, and Statistics exposes the stored CPatternStatistic
''' objects. The table starts empty whatever pattern count is passed in.
''' </summary>
Friend Class CPatternResult
    Private mnSymbolIndex As Integer
    Private msSymbol As String
    Private msCountry As String
    Private msExchange As String
    Private mnSymbolType As DrasaDex.enuSymbolType
    Private mnPeriodicity As DrasaDex.enuPeriodicity
    Private mnCompression As Short
    Private matResults() As DrasaDex.CPatternBase.TypePatternResult
    Private mcolStats As Hashtable

    Public Sub New(ByVal nSymbolIndex As Integer, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal atResults() As DrasaDex.CPatternBase.TypePatternResult, ByVal nNumPatterns As Integer)
        mnSymbolIndex = nSymbolIndex
        msSymbol = sSymbol
        msCountry = sCountry
        msExchange = sExchange
        mnSymbolType = nSymbolType
        mnPeriodicity = nPeriodicity
        mnCompression = nCompression
        ' nNumPatterns only sets the starting capacity; the Hashtable grows past it, and a
        ' negative value makes the constructor throw.
        mcolStats = New Hashtable(nNumPatterns)
        ' The caller's array reference is kept, so later changes to its elements through either
        ' reference are seen by both.
        matResults = atResults
    End Sub

    Public ReadOnly Property SymbolIndex() As Integer
        Get
            Return mnSymbolIndex
        End Get
    End Property


    Public ReadOnly Property Symbol() As String
        Get
            Return msSymbol
        End Get
    End Property
    Public ReadOnly Property Country() As String
        Get
            Return msCountry
        End Get
    End Property
    Public ReadOnly Property Exchange() As String
        Get
            Return msExchange
        End Get
    End Property
    Public ReadOnly Property SymbolType() As DrasaDex.enuSymbolType
        Get
            Return mnSymbolType
        End Get
    End Property
    Public ReadOnly Property Periodicity() As DrasaDex.enuPeriodicity
        Get
            Return mnPeriodicity
        End Get
    End Property
    Public ReadOnly Property Compression() As Short
        Get
            Return mnCompression
        End Get
    End Property
    Public Property Results() As DrasaDex.CPatternBase.TypePatternResult()
        Get
            Return matResults
        End Get
        Set(ByVal Value As DrasaDex.CPatternBase.TypePatternResult())
            matResults = Value
        End Set
    End Property

    Public ReadOnly Property Statistics() As System.Collections.ICollection
        Get
            ' Returns the table's live value collection, in no defined order, so entries added or
            ' removed afterwards show through it.
            Return mcolStats.Values
        End Get
    End Property
    Public Sub SaveAnalysisStats(ByVal sPatternName As String, ByVal dLastBarDate As Date, ByVal dAnalysisDate As Date)
        Dim oStat As CPatternStatistic
        ' Hashtable.Item yields Nothing for an absent key, which sends a first save for a name
        ' down the Add branch; keys match by exact, case-sensitive string equality.
        oStat = CType(mcolStats.Item(sPatternName), CPatternStatistic)
        If oStat Is Nothing Then
            mcolStats.Add(sPatternName, New CPatternStatistic(sPatternName, dLastBarDate, dAnalysisDate))
        Else
            oStat.LastBarDate = dLastBarDate
            oStat.LastAnalyzed = dAnalysisDate
        End If
    End Sub
    Public Sub DeleteStat(ByVal sPatternName As String)
        ' Removing a name that was never saved does nothing.
        mcolStats.Remove(sPatternName)
    End Sub

    Public Function GetStatInfo(ByVal sPatternName As String, ByRef dLastBarDate As Date, ByRef dLastAnalyzed As Date) As Boolean
        Dim oStat As CPatternStatistic

        oStat = CType(mcolStats.Item(sPatternName), CPatternStatistic)
        ' An unknown name returns False with both dates set to Date.MinValue, so callers can treat
        ' it as never analyzed.
        If oStat Is Nothing Then
            dLastBarDate = Date.MinValue
            dLastAnalyzed = Date.MinValue
            Return False
        Else
            dLastBarDate = oStat.LastBarDate
            dLastAnalyzed = oStat.LastAnalyzed
            Return True
        End If
    End Function

End Class
