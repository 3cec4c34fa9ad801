Option Explicit On

Imports System.IO

' One bar (date and quote); 015 stores the last bar of a series with its cached signals and
' compares it on load to tell whether the cache is outdated.
<System.Runtime.InteropServices.Guid(TypeBarInfo_GUID)>
Public Structure TypeBarInfo
    Dim dDate As Date
    Dim tQuote As TypeQuote

    Public Sub ToBinary(ByVal oWriter As BinaryWriter)
        oWriter.Write(dDate.ToBinary())
        oWriter.Write(tQuote.fOpen) : oWriter.Write(tQuote.fHigh) : oWriter.Write(tQuote.fLow)
        oWriter.Write(tQuote.fClose) : oWriter.Write(tQuote.fVolume) : oWriter.Write(tQuote.fOpenInt)
    End Sub

    Public Sub FromBinary(ByVal oReader As BinaryReader)
        dDate = Date.FromBinary(oReader.ReadInt64())
        tQuote.fOpen = oReader.ReadSingle() : tQuote.fHigh = oReader.ReadSingle() : tQuote.fLow = oReader.ReadSingle()
        tQuote.fClose = oReader.ReadSingle() : tQuote.fVolume = oReader.ReadSingle() : tQuote.fOpenInt = oReader.ReadSingle()
    End Sub

    ' 0 when both bars hold the same date (only the day when bDateOnly) and the same quote.
    Public Function CompareTo(ByVal tOther As TypeBarInfo, ByVal bDateOnly As Boolean) As Integer
        Dim n As Integer = If(bDateOnly, dDate.Date.CompareTo(tOther.dDate.Date), dDate.CompareTo(tOther.dDate))
        If n <> 0 Then Return n
        For Each an In {({tQuote.fOpen, tOther.tQuote.fOpen}), ({tQuote.fHigh, tOther.tQuote.fHigh}), ({tQuote.fLow, tOther.tQuote.fLow}), ({tQuote.fClose, tOther.tQuote.fClose}), ({tQuote.fVolume, tOther.tQuote.fVolume}), ({tQuote.fOpenInt, tOther.tQuote.fOpenInt})}
            n = an(0).CompareTo(an(1))
            If n <> 0 Then Return n
        Next
        Return 0
    End Function
End Structure
