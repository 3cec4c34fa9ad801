' Saves and restores the vote line signals for each periodicity and compression pair of the
' analysed symbol as a binary blob tagged "_VoteLine". SaveVoteLineSignals writes the price record
' count, the last price bar and the serialized signals, then stores the buffer through the voting
' result that goVote returns for the symbol. LoadVoteLine reads such a blob back from that stored
' result, or reads signal data from the strategy runner manager. For local blobs it can reject the
' data when the prices have changed since saving, and it places the decoded signals in one of
' three signal slots of the matPCS entry. FindPCIndex finds a pair's position in matPCS by linear
' search.
Option Strict Off
Option Explicit On

Imports System.IO

Imports OpenTick

Imports DrasaDex.enuDPErrorConstants
Imports System.Windows.Forms

Imports OTRTManager2016.CDPManagerClass
Imports OTUtility2016


Partial Public Class CAnalyze
    Implements DrasaDex.IOTDataNotify
    Implements DrasaDex.IAnalyze
    Implements System.IDisposable

#Region "COM GUIDs"
#End Region

#Region "CSetupData Class Declaration"
    ''' <summary>
    ''' Holds a strategy name with its setup text, which starts as "(Not Set)" and not dirty.
    ''' </summary>
    Private Class CSetupData

        Public Sub New(ByVal sStrategy As String)

            Strategy = sStrategy
            Data = "(Not Set)"
            Dirty = False

        End Sub

        Public Strategy As String
        Public Data As String
        Public Dirty As Boolean

    End Class
#End Region

#Region "CDynamicTrendData Class Declaration"

    ''' <summary>
    ''' Holds setup text like CSetupData but with no strategy name, also starting as "(Not Set)" and
    ''' not dirty.
    ''' </summary>
    Private Class CDynamicTrendData

        Public Sub New()

            Data = "(Not Set)"
            Dirty = False

        End Sub

        Public Data As String
        Public Dirty As Boolean

    End Class

#End Region

#Region " INTERNAL MEMBERS"

#End Region

#Region " PRIVATE MEMBERS"


#End Region

#Region " PUBLIC MEMBERS"


#End Region

#Region " PROPERTIES "

#End Region

#Region " INTERNAL PROCEDURES "

#End Region

#Region " PRIVATE PROCEDURES "

    ' PURPOSE: Load Vote Line
    ' RETURNS: TRUE, if successful. FALSE, otherwise
    Private Function LoadVoteLine(ByVal nPCIndex As Integer, _
        ByVal oData As CRTData, _
        ByVal oResult As DrasaDex.CVotingResultBase, _
        ByVal oConditionsMgr As DrasaDex.CConditionManager, _
        ByVal bCheckOutdated As Boolean, _
        ByVal bFromServer As Boolean, _
        ByRef nNumDPRec As Integer, _
        ByVal bDSS As Boolean) As Boolean

        ' Zeroed first so that every early False return leaves the record count at 0; it is only
        ' filled from the stream on local loads.
        nNumDPRec = 0
        If oData Is Nothing Then Return False
        ' The result object is needed only for local loads, because server data comes through
        ' goStrategyRunnerManager instead.
        If Not bFromServer Then If oResult Is Nothing Then Return False

        Dim oPrices As DrasaDex.CNSDPBase = oData.DPObject(matPCS(nPCIndex).nPeriodicity, matPCS(nPCIndex).nCompression)
        If oPrices Is Nothing Then Return False
        ' An empty price series has no last bar to compare and no dates for the signals, so the
        ' load fails.
        If oPrices.NumRec = 0 Then Return False

        Dim sbData() As Byte
        If bFromServer Then
            sbData = goGlobals.goStrategyRunnerManager.GetVoteLineData(goVote.BestStrategy, msSymbol, msCountry, mnSymbolType, matPCS(nPCIndex).nPeriodicity, matPCS(nPCIndex).nCompression)
        Else
            ' The 1900-01-01 date and the "_VoteLine" tag must match what SaveVoteLineSignals
            ' passes to SaveBinary, or the blob is not found.
            sbData = oResult.LoadBinary(matPCS(nPCIndex).nPeriodicity, matPCS(nPCIndex).nCompression, New Date(1900, 1, 1), "_VoteLine")
        End If

        If sbData Is Nothing Then Return False

        Dim oMemStream As New MemoryStream(sbData)
        Dim oReader As New BinaryReader(oMemStream)
        Dim oLastBar1 As DrasaDex.TypeBarInfo, oLastBar2 As DrasaDex.TypeBarInfo

        Try

            ' Local blobs begin with the header from SaveVoteLineSignals, an Int32 count and then
            ' a bar. Server data is read with no header, straight into GetSignals. The header must
            ' be consumed in the same order it was written, or the signals would be read from the
            ' wrong offset.
            If Not bFromServer Then
                nNumDPRec = oReader.ReadInt32()

                ' For example, a blob saved when there were 500 records is rejected once the
                ' prices hold 501, so the caller sees False.
                If bCheckOutdated Then

                    'if the rec count has changed, we're outdated
                    If nNumDPRec <> oPrices.NumRec Then Return False

                    ' The stored last bar is checked against one rebuilt from the current final
                    ' price record, so a revised final bar also makes the blob outdated.
                    oLastBar2.FromBinary(oReader)
                    oLastBar1.dDate = oPrices.Date(oPrices.NumRec - 1)
                    oLastBar1.tQuote.fOpen = oPrices.Open(oPrices.NumRec - 1)
                    oLastBar1.tQuote.fHigh = oPrices.High(oPrices.NumRec - 1)
                    oLastBar1.tQuote.fLow = oPrices.Low(oPrices.NumRec - 1)
                    oLastBar1.tQuote.fClose = oPrices.Close(oPrices.NumRec - 1)
                    oLastBar1.tQuote.fVolume = oPrices.Volume(oPrices.NumRec - 1)
                    oLastBar1.tQuote.fOpenInt = oPrices.OpenInt(oPrices.NumRec - 1)

                    'note: changed this test to not include time
                    If oLastBar1.CompareTo(oLastBar2, True) <> 0 Then Return False

                Else
                    'not checked for outdate, but the not checked 'last bar' data should be read
                    oLastBar2.FromBinary(oReader)
                End If

            End If

            ' DSS takes priority, so a DSS load from the server still fills oSignalsDSS and not
            ' oSignalsServer.
            If bDSS Then
                matPCS(nPCIndex).oSignalsDSS = goVote.GetSignals(oReader, oPrices.ArrDate(), oConditionsMgr)
            ElseIf bFromServer Then
                matPCS(nPCIndex).oSignalsServer = goVote.GetSignals(oReader, oPrices.ArrDate(), oConditionsMgr)
            Else
                matPCS(nPCIndex).oSignals = goVote.GetSignals(oReader, oPrices.ArrDate(), oConditionsMgr)
            End If

            ' Returning inside Try still runs Finally, which closes the reader on success and on
            ' every early return.
            Return True

        Finally

            oReader.Close()

        End Try

    End Function

    ''' <summary>
    ''' Saves only the regular signals of a pair. It does nothing if the pair is not found or no
    ''' signals have been computed for it.
    ''' </summary>
    Private Sub SaveVoteLine(ByVal nPeriodicity As DrasaDex.enuPeriodicity, _
        ByVal nCompression As Short)

        Dim nPCIndex As Integer = PCRecord(nPeriodicity, nCompression, False)
        If nPCIndex < 0 Then Exit Sub

        If matPCS(nPCIndex).oSignals Is Nothing Then Exit Sub
        SaveVoteLineSignals(nPeriodicity, nCompression, matPCS(nPCIndex).oSignals, False)

    End Sub

    Friend Sub SaveVoteLineSignals(ByVal nPeriodicity As DrasaDex.enuPeriodicity, _
        ByVal nCompression As Short, _
        ByVal oSignals As DrasaDex.CVotingSignalsBase, _
        ByVal bDSS As Boolean)

        ' The header needs the current prices, so nothing is saved without loaded data or with an
        ' empty series.
        If moData Is Nothing Then Exit Sub
        Dim oPrices As DrasaDex.CNSDPBase = moData.DPObject(nPeriodicity, nCompression)
        If oPrices Is Nothing Then Exit Sub
        If oPrices.NumRec = 0 Then Exit Sub

        Dim oMemStream As New MemoryStream
        Dim oWriter As New BinaryWriter(DirectCast(oMemStream, Stream))

        oWriter.Write(oPrices.NumRec)
        Dim oLastBar As DrasaDex.TypeBarInfo
        If oPrices.NumRec > 0 Then
            oLastBar.dDate = oPrices.Date(oPrices.NumRec - 1)
            oLastBar.tQuote.fOpen = oPrices.Open(oPrices.NumRec - 1)
            oLastBar.tQuote.fHigh = oPrices.High(oPrices.NumRec - 1)
            oLastBar.tQuote.fLow = oPrices.Low(oPrices.NumRec - 1)
            oLastBar.tQuote.fClose = oPrices.Close(oPrices.NumRec - 1)
            oLastBar.tQuote.fVolume = oPrices.Volume(oPrices.NumRec - 1)
            oLastBar.tQuote.fOpenInt = oPrices.OpenInt(oPrices.NumRec - 1)
        End If
        oLastBar.ToBinary(oWriter)

        Dim oVoteResult As DrasaDex.CVotingResultBase
        If bDSS Then
            ' The DSS flag selects which condition manager serializes the signals; a load should
            ' decode them with the matching manager.
            oSignals.ToBinary(oWriter, oPrices, True, False, False, False, False, 1, goConditionsMgrDSS())
        Else
            oSignals.ToBinary(oWriter, oPrices, True, False, False, False, False, 1, goConditionsMgr())
        End If

        oVoteResult = goVote.GetResult(msSymbol, msCountry, msExchange, mnSymbolType, bDSS)
        ' The buffer is taken from the stream before the writer is closed, because closing the
        ' writer also closes the stream.
        oVoteResult.SaveBinary(nPeriodicity, nCompression, New Date(1900, 1, 1), "_VoteLine", oMemStream.GetBuffer)

        oWriter.Close()

    End Sub

    Private Function FindPCIndex(ByVal nPeriodicity As DrasaDex.enuPeriodicity, _
        ByVal nCompression As Short) As Integer

        Dim nIndex As Integer

        ' -1 is the not-found result, returned when mnPCCount is 0 or no entry matches; otherwise
        ' the first matching index wins.
        FindPCIndex = -1

        For nIndex = 0 To mnPCCount - 1

            If matPCS(nIndex).nPeriodicity = nPeriodicity And _
               matPCS(nIndex).nCompression = nCompression Then

                FindPCIndex = nIndex
                Exit For

            End If

        Next nIndex

    End Function

#End Region

End Class
