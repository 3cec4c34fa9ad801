Option Explicit On

Imports System.IO

' Hot strategy finder (041 CHotStrategyFinder): settings of a run, and its results by strategy and
' date bin. The run results are stored as one binary field (ToBinary/FromBinary).

<System.Runtime.InteropServices.Guid(TypeHotStrategyFinderSettings_GUID)>
Public Structure TypeHotStrategyFinderSettings
    ''' <summary>
    ''' Every field here feeds Key, so a setting added to this structure only takes part in
    ''' CompareTo once Key includes it.
    ''' </summary>
    Dim nList As enuListRunOptions
    Dim nTestPeriod As enuSimulationPeriod
    Dim nTradeType As enuTradeTypes
    Dim nNumBins As Integer
    Dim nPeriodicity As enuPeriodicity
    Dim nCompression As Short
    Dim sRankBy As String
    Dim nPlotTop As Integer
    Dim nStrategyExitType As enuStrategyExitType
    Dim nStrategyOptimizationType As enuStrategyOptimizationType
    Dim nNumStrategiesToTest As Integer
    ''' <summary>
    ''' Key joins the names in array order and treats Nothing as an empty array, so Nothing and a
    ''' zero-length array compare equal while the same names in another order do not.
    ''' </summary>
    Dim asStrategiesToTest() As String
    Dim bFloatingBacktest As Boolean
    Dim dBTEndDate As Date
    Dim dBTFixedStartDate As Date
    Dim dBTFixedEndDate As Date
    Dim nLenBT As Integer
    Dim nLenFT As Integer

    ' 0 when every setting is the same (a changed setting means the results must be run again).
    Public Function CompareTo(ByVal tOther As TypeHotStrategyFinderSettings) As Integer
        ' The Keys are compared ordinally as strings, so only zero versus non-zero is meaningful:
        ' nPlotTop 10 against 5 gives a negative result because the character 1 sorts before 5.
        Dim sMe As String = Key(), sOther As String = tOther.Key()
        Return String.CompareOrdinal(sMe, sOther)
    End Function

    Private Function Key() As String
        ' Enums go in as their Integer values and dates as Ticks, so two dates with the same ticks
        ' but a different Kind count as equal; Booleans appear as True or False.
        Return String.Join(vbTab, CInt(nList), CInt(nTestPeriod), CInt(nTradeType), nNumBins, CInt(nPeriodicity), nCompression, sRankBy, nPlotTop,
                           CInt(nStrategyExitType), CInt(nStrategyOptimizationType), nNumStrategiesToTest, String.Join(vbLf, If(asStrategiesToTest, New String() {})),
                           bFloatingBacktest, dBTEndDate.Ticks, dBTFixedStartDate.Ticks, dBTFixedEndDate.Ticks, nLenBT, nLenFT)
    End Function
End Structure

<System.Runtime.InteropServices.Guid(TypeHotStrategyFinderStats_GUID)>
Public Structure TypeHotStrategyFinderStats
    Dim nNT As Integer
    Dim nNL As Integer
    Dim nNS As Integer
    Dim fAPR As Single
    Dim fHR As Single
    Dim fPPT As Single
    Dim fPPTNT As Single
    Dim fPPercent As Single

    ''' <summary>
    ''' Writes three Int32 then five Singles, 32 bytes in all; FromBinary reads them back in exactly
    ''' this order, so the two must change together.
    ''' </summary>
    Friend Sub ToBinary(ByVal oWriter As BinaryWriter)
        oWriter.Write(nNT) : oWriter.Write(nNL) : oWriter.Write(nNS)
        oWriter.Write(fAPR) : oWriter.Write(fHR) : oWriter.Write(fPPT) : oWriter.Write(fPPTNT) : oWriter.Write(fPPercent)
    End Sub

    Friend Sub FromBinary(ByVal oReader As BinaryReader)
        nNT = oReader.ReadInt32() : nNL = oReader.ReadInt32() : nNS = oReader.ReadInt32()
        fAPR = oReader.ReadSingle() : fHR = oReader.ReadSingle() : fPPT = oReader.ReadSingle() : fPPTNT = oReader.ReadSingle() : fPPercent = oReader.ReadSingle()
    End Sub
End Structure

<System.Runtime.InteropServices.Guid(TypeHotStrategyFinderBin_GUID)>
Public Structure TypeHotStrategyFinderBin
    Dim dDateBegin As Date
    Dim dDateEnd As Date
End Structure

<System.Runtime.InteropServices.Guid(TypeHotStrategyFinderResults_GUID)>
Public Structure TypeHotStrategyFinderResults
    Dim sStrategy As String
    Dim nRank As Integer
    Dim tCumulativeStats As TypeHotStrategyFinderStats
    ''' <summary>
    ''' Each result carries its own per-bin arrays; ToBinary writes both with a length prefix, and
    ''' either may be Nothing.
    ''' </summary>
    Dim atBinStats() As TypeHotStrategyFinderStats
    Dim afBinStatValues() As Single
End Structure

<System.Runtime.InteropServices.Guid(TypeHotStrategyFinderRunResults_GUID)>
Public Structure TypeHotStrategyFinderRunResults
    Dim dBTStartDate As Date
    Dim dBTEndDate As Date
    Dim dFTStartDate As Date
    Dim dFTEndDate As Date
    Dim adDate() As Date
    Dim atBins() As TypeHotStrategyFinderBin
    Dim atResults() As TypeHotStrategyFinderResults
    Dim abPlot() As Boolean
    Dim afBinMinValues() As Single
    Dim afBinMaxValues() As Single

    ''' <summary>
    ''' Layout: the four dates, then adDate, atBins, atResults, abPlot, afBinMinValues and
    ''' afBinMaxValues, each array with a four-byte length first; the stream holds no version or
    ''' marker, so FromBinary must follow this order exactly.
    ''' </summary>
    Public Sub ToBinary(ByVal oWriter As BinaryWriter)
        For Each d In {dBTStartDate, dBTEndDate, dFTStartDate, dFTEndDate}
            ' Date.ToBinary keeps the Kind as well as the ticks, 8 bytes per date.
            oWriter.Write(d.ToBinary())
        Next
        WriteArray(oWriter, adDate, Sub(d) oWriter.Write(d.ToBinary()))
        WriteArray(oWriter, atBins, Sub(t)
                                        oWriter.Write(t.dDateBegin.ToBinary()) : oWriter.Write(t.dDateEnd.ToBinary())
                                    End Sub)
        WriteArray(oWriter, atResults, Sub(t)
                                           ' A Nothing strategy name is written as an empty
                                           ' string, so it reads back as an empty string;
                                           ' BinaryWriter prefixes the string with its encoded
                                           ' length.
                                           oWriter.Write(If(t.sStrategy, "")) : oWriter.Write(t.nRank)
                                           ' Each result nests its cumulative stats and then its
                                           ' two bin arrays, so its byte size varies with the bin
                                           ' count.
                                           t.tCumulativeStats.ToBinary(oWriter)
                                           WriteArray(oWriter, t.atBinStats, Sub(s) s.ToBinary(oWriter))
                                           WriteArray(oWriter, t.afBinStatValues, Sub(f) oWriter.Write(f))
                                       End Sub)
        ' BinaryWriter writes each Boolean as one byte.
        WriteArray(oWriter, abPlot, Sub(b) oWriter.Write(b))
        WriteArray(oWriter, afBinMinValues, Sub(f) oWriter.Write(f))
        WriteArray(oWriter, afBinMaxValues, Sub(f) oWriter.Write(f))
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader)
        ' A truncated stream makes the BinaryReader throw EndOfStreamException part way, with the
        ' fields read so far already replaced.
        dBTStartDate = Date.FromBinary(oReader.ReadInt64()) : dBTEndDate = Date.FromBinary(oReader.ReadInt64())
        dFTStartDate = Date.FromBinary(oReader.ReadInt64()) : dFTEndDate = Date.FromBinary(oReader.ReadInt64())
        adDate = ReadArray(oReader, Function() Date.FromBinary(oReader.ReadInt64()))
        atBins = ReadArray(oReader, Function() New TypeHotStrategyFinderBin With {.dDateBegin = Date.FromBinary(oReader.ReadInt64()), .dDateEnd = Date.FromBinary(oReader.ReadInt64())})
        atResults = ReadArray(oReader, Function()
                                           ' The With initializer reads sStrategy before nRank,
                                           ' the same order ToBinary wrote them.
                                           Dim t As New TypeHotStrategyFinderResults With {.sStrategy = oReader.ReadString(), .nRank = oReader.ReadInt32()}
                                           t.tCumulativeStats.FromBinary(oReader)
                                           t.atBinStats = ReadArray(oReader, Function()
                                                                                 Dim s As New TypeHotStrategyFinderStats
                                                                                 s.FromBinary(oReader)
                                                                                 Return s
                                                                             End Function)
                                           t.afBinStatValues = ReadArray(oReader, Function() oReader.ReadSingle())
                                           Return t
                                       End Function)
        abPlot = ReadArray(oReader, Function() oReader.ReadBoolean())
        afBinMinValues = ReadArray(oReader, Function() oReader.ReadSingle())
        afBinMaxValues = ReadArray(oReader, Function() oReader.ReadSingle())
    End Sub

    ' An array that is Nothing is written with length -1 and read back as Nothing.
    Private Shared Sub WriteArray(Of T)(ByVal oWriter As BinaryWriter, ByVal a() As T, ByVal delWrite As Action(Of T))
        ' Example: three Singles take 4 bytes of length plus 12 bytes of values; an empty array
        ' writes only the length 0.
        oWriter.Write(If(a Is Nothing, -1, a.Length))
        If a IsNot Nothing Then Array.ForEach(a, delWrite)
    End Sub

    Private Shared Function ReadArray(Of T)(ByVal oReader As BinaryReader, ByVal delRead As Func(Of T)) As T()
        Dim n As Integer = oReader.ReadInt32()
        ' A negative length reads back as Nothing and zero gives an empty array, so Nothing and
        ' empty survive the round trip as distinct values.
        If n < 0 Then Return Nothing
        ' VB arrays are declared by upper bound, so a(n - 1) holds n elements; for n = 0 it is
        ' a(-1), an empty array.
        Dim a(n - 1) As T
        For i As Integer = 0 To n - 1
            a(i) = delRead()
        Next
        Return a
    End Function
End Structure
