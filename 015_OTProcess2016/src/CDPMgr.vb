' Supplies data-point objects, symbol objects, trade periods, fundamentals and scan-list
' membership to COM callers of IOTDPMgr, mostly by forwarding to global services such as
' goDataServer, goTradePeriodMgr, goOmniScans and goOTProcessCallback. Data requests funnel into
' GetDP. GetDP moves the call onto the thread that owns gfrmThreadSynch, then either accepts or
' resolves the symbol and takes a data reference from goDataServer. It may then load and download
' missing data. It returns either a copy, with the reference released, or the live object, whose
' reference the caller later releases through FreeDataReference. Two shared fields hold the
' current plotting group and symbol, which any code may set or read.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports DrasaDex
Imports OTUtility2016

''' <summary>
''' ComClass takes the class identifier and the interface identifier that COM clients bind to, so
''' changing either GUID breaks existing registrations.
''' </summary>
<Microsoft.VisualBasic.ComClass("3058B355-1E04-45B3-AFD4-00B573D8793D", "2BAA4BA3-6FB4-40CF-9673-BBB36A1F9FFF")> Public Class CDPMgr
    Implements DrasaDex.IOTDPMgr

    ''' <summary>
    ''' Built once so that GetDP can hand itself to gfrmThreadSynch.Invoke when it is called from
    ''' another thread.
    ''' </summary>
    Private mdelGetDP As New GetDPDelegate(AddressOf GetDP)


#Region "generated base class calls"
    ''' <summary>
    ''' Fills the ByRef outputs with the symbol used to confirm a data point. For a time frame it is
    ''' the data point's own symbol. For an index it is the symbol's IndexSymbol field, or a default
    ''' index for its exchange. For group, sector and subgroup it comes from the LSNS data. Other
    ''' types return without touching the outputs.
    ''' </summary>
    Private Sub IOTDPMgr_GetConfirmingSymbolOT(ByVal nType As DrasaDex.enuDPConfirmation, ByVal sDPSymbol As String, ByVal sDPCountry As String, ByVal sDPExchange As String, ByVal nDPSymbolType As DrasaDex.enuSymbolType, ByRef sSymbol As String, ByRef sCountry As String, ByRef sExchange As String, ByRef nSymbolType As DrasaDex.enuSymbolType) Implements DrasaDex.IOTDPMgr.GetConfirmingSymbolOT
        Dim tSymbol As DrasaDex.TypeSymbolInfo
        Dim oSymbol As New CSymbol
        Dim oSymbol2 As New CSymbol

        Select Case nType
        Case DrasaDex.enuDPConfirmation.enuDPConfirmationTimeFrame
            sSymbol = sDPSymbol
            sCountry = sDPCountry
            sExchange = sDPExchange
            nSymbolType = nDPSymbolType

        Case DrasaDex.enuDPConfirmation.enuDPConfirmationIndex
            oSymbol.SetSymbol(sDPSymbol, "CDPMgr.IOTDPMgr_GetConfirmingSymbolOT - DP")
            Dim sIndexSymbol As String = oSymbol.GetFieldString("IndexSymbol")
            ' An empty IndexSymbol falls back to a fixed index per exchange. For example, exchange
            ' "nyse" is uppercased and gives "$NYA", keeping the data point's country and
            ' exchange, with the type set to index.
            If Len(sIndexSymbol) > 0 Then
                oSymbol2.SetSymbol(sIndexSymbol, "CDPMgr.IOTDPMgr_GetConfirmingSymbolOT - Confirm")
                sSymbol = sIndexSymbol
                sCountry = oSymbol2.Country
                sExchange = oSymbol2.Exchange
                nSymbolType = oSymbol2.SymType
            Else
                Dim sEx As String = UCase$(sDPExchange)
                Select Case sEx
                Case "AMEX"
                    sSymbol = "$XAX"
                Case "NASDAQ"
                    sSymbol = "$COMPQ"
                Case "NYSE"
                    sSymbol = "$NYA"
                ' An unlisted exchange leaves every ByRef output exactly as the caller passed it
                ' in. Both symbols are disposed here because this path leaves before the shared
                ' cleanup at the end.
                Case Else
                    If Not oSymbol Is Nothing Then oSymbol.Dispose()
                    If Not oSymbol2 Is Nothing Then oSymbol2.Dispose()
                    Exit Sub
                End Select

                sCountry = sDPCountry
                sExchange = sDPExchange
                nSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeIndex
            End If

        Case DrasaDex.enuDPConfirmation.enuDPConfirmationGroup, DrasaDex.enuDPConfirmation.enuDPConfirmationSector, DrasaDex.enuDPConfirmation.enuDPConfirmationSubGroup
            ' The outputs are cleared first so that a run outside batch download, or a failed
            ' lookup, returns an empty symbol with type -1 instead of stale caller values.
            sSymbol = ""
            sCountry = ""
            sExchange = ""
            nSymbolType = -1
            If goGlobals.BatchDownload Then
                If goGlobals.goLSNSData.GetSymbolInfo("", sDPSymbol, tSymbol) Then
                    ' One symbol record serves all three types; nType selects which field becomes
                    ' the confirming symbol. Any type other than sector or group falls to the
                    ' subgroup field.
                    If nType = DrasaDex.enuDPConfirmation.enuDPConfirmationSector Then
                        sSymbol = tSymbol.sSector
                    ElseIf nType = DrasaDex.enuDPConfirmation.enuDPConfirmationGroup Then
                        sSymbol = tSymbol.sGroup
                    Else
                        sSymbol = tSymbol.sSubGroup
                    End If
                    sCountry = tSymbol.sCountry
                    sExchange = tSymbol.sExchange
                    nSymbolType = DrasaDex.enuSymbolType.enuSymbolTypeGroup
                End If
            End If

        ' An unhandled confirmation type also leaves the outputs untouched.
        Case Else
            If Not oSymbol Is Nothing Then oSymbol.Dispose()
            If Not oSymbol2 Is Nothing Then oSymbol2.Dispose()
            Exit Sub
        End Select

        ' Every path that reaches the end of the Select releases both symbol objects here.
        If Not oSymbol Is Nothing Then oSymbol.Dispose()
        If Not oSymbol2 Is Nothing Then oSymbol2.Dispose()
    End Sub

    Private Function IOTDPMgr_GetDPEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByRef tDPSymbol As DrasaDex.tSymbol, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean) As DrasaDex.IOTDP Implements DrasaDex.IOTDPMgr.GetDPEx
        ' Passing False makes GetDP return a copy and release its data reference before returning.
        Return IOTDPMgr_GetDPExEx(sSymbol, sCountry, sExchange, nSymbolType, tDPSymbol, nPeriodicity, nCompression, bUselDP, False)
    End Function
    Private Function IOTDPMgr_GetDPExEx(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByRef tDPSymbol As DrasaDex.tSymbol, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean, ByVal bKeepReference As Boolean) As DrasaDex.IOTDP Implements DrasaDex.IOTDPMgr.GetDPExEx
        ' No data object is handed back to the caller here, so Nothing is passed for oData.
        Return GetDP(sSymbol, sCountry, sExchange, nSymbolType, tDPSymbol, nPeriodicity, nCompression, bUselDP, bKeepReference, Nothing)
    End Function

    ''' <summary>
    ''' Keeps the reference; the caller releases it through FreeDataReference. oData is Nothing when GetDP returned no data object.
    ''' </summary>
    Private Function IOTDPMgr_GetDataReference(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByRef tDPSymbol As DrasaDex.tSymbol, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean, ByRef oData As DrasaDex.IOTRTData) As DrasaDex.IOTDP Implements DrasaDex.IOTDPMgr.GetDataReference
        Dim oDP As DrasaDex.IOTDP
        Dim vData As CRTData

        ' Passing True keeps the data reference open. vData receives the CRTData that the caller
        ' must later hand to FreeDataReference.
        oDP = GetDP(sSymbol, sCountry, sExchange, nSymbolType, tDPSymbol, nPeriodicity, nCompression, bUselDP, True, vData)
        If vData Is Nothing Then
            oData = Nothing
        Else
            oData = vData
        End If
        Return oDP
    End Function

    Private Sub IOTDPMgr_FreeDataReference(ByVal oRTData As DrasaDex.IOTRTData) Implements DrasaDex.IOTDPMgr.FreeDataReference
        ' Counterpart to GetDataReference; it releases the reference that GetDP kept when
        ' bKeepReference was True.
        goDataServer.FreeReference(oRTData, Nothing)
    End Sub

    ''' <summary>
    ''' Each call builds a new symbol object from the data point's identity and hands it to the
    ''' caller without disposing it.
    ''' </summary>
    Private Function IOTDPMgr_GetSymbolObject(ByVal oDP As DrasaDex.IOTDP) As DrasaDex.INSSymbol Implements DrasaDex.IOTDPMgr.GetSymbolObject
        Dim oSym As INSSymbol
        oSym = New CSymbol
        oSym.Initialize(oDP.Symbol, oDP.Country, oDP.Exchange, oDP.SymbolType, "IOTDPMgr_GetSymbolObject")
        IOTDPMgr_GetSymbolObject = oSym
    End Function

    Private Function IOTDPMgr_GetTradePeriod(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short) As DrasaDex.INSTradePeriodPC Implements DrasaDex.IOTDPMgr.GetTradePeriod
        ' Asks for the trade period with an invalid time zone and no extra argument, the same way
        ' CreateDP does.
        IOTDPMgr_GetTradePeriod = goTradePeriodMgr.GetReference(sSymbol, sCountry, sExchange, nPeriodicity, nCompression, enuNSTimeZone.enuTZInvalid, Nothing)
    End Function

    ''' <summary>
    ''' Builds a new CDP for the given symbol and period. The CDP gets a tick size, and for futures
    ''' and cash it also gets COT and seasonality data. Its trade period is taken from the period's
    ''' base periodicity and compression.
    ''' </summary>
    Private Function IOTDPMgr_CreateDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByVal oPeriod As DrasaDex.IPeriod) As DrasaDex.IOTDP Implements DrasaDex.IOTDPMgr.CreateDP
        Dim dTickSize As Double
        Dim oSymbol As INSSymbol = Nothing
        Dim oCOT As DrasaDex.IOTCOTCommodityData
        Dim oDP As DrasaDex.IOTDP
        Dim oSeasonality As IOTSeasonalityData
        Dim oTradePeriod As INSTradePeriodPC

        Try
            ' Only these four symbol types read a tick size. Every other type passes 0 to the CDP.
            If nSymbolType = enuSymbolType.enuSymbolTypeFuture Or _
               nSymbolType = enuSymbolType.enuSymbolTypeCash Or _
               nSymbolType = enuSymbolType.enuSymbolTypeCommodity Or _
               nSymbolType = enuSymbolType.enuSymbolTypeBondMaturity Then
                oSymbol = New CSymbol()
                oSymbol.Initialize(sSymbol, sCountry, sExchange, nSymbolType, "IOTDPMgr_CreateDP")
                dTickSize = oSymbol.TickSize
            End If

            ' oSymbol is always set on this branch, because future and cash are both among the
            ' types that created it above. COT and seasonality are looked up by the symbol's
            ' commodity.
            If nSymbolType = enuSymbolType.enuSymbolTypeFuture Or nSymbolType = enuSymbolType.enuSymbolTypeCash Then
                oCOT = goCOTData.Item(oSymbol.Commodity, True)
                oSeasonality = goSeasonality.Item(oSymbol.Commodity, True)
            Else
                oCOT = Nothing
                oSeasonality = Nothing
            End If
        Finally
            ' The symbol is disposed before the CDP is built, so every value it contributes has to
            ' be read inside the Try.
            If Not oSymbol Is Nothing Then oSymbol.Dispose()
        End Try

        oDP = New OTVotingEngine2016.CDP


        oTradePeriod = goTradePeriodMgr.GetReference(sSymbol, sCountry, sExchange, oPeriod.BasePeriodicity, oPeriod.BaseCompression, enuNSTimeZone.enuTZInvalid, Nothing)
        ' Me is passed so that the new CDP can reach this manager.
        oDP.Initialize(sSymbol, sCountry, sExchange, nSymbolType, dTickSize, oPeriod, oTradePeriod, Me, oCOT, oSeasonality)
        IOTDPMgr_CreateDP = oDP
    End Function

    Private Function IOTDPMgr_InList(ByVal sListName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType) As Boolean Implements DrasaDex.IOTDPMgr.InList
        ' Matches a symbol against a scan list using the rules in SymbolExistsInScanList.
        IOTDPMgr_InList = SymbolExistsInScanList(sListName, sSymbol, sCountry, sExchange, nSymbolType)
    End Function

    Private Function IOTDPMgr_ResolveSymbol(ByRef tSymbolToResolve As DrasaDex.tSymbol, ByRef tRefSymbol As DrasaDex.tSymbol, ByRef tSymbolResolved As DrasaDex.tSymbol) As Boolean Implements DrasaDex.IOTDPMgr.ResolveSymbol
        ' Only the identity fields of tSymbolToResolve are used. Resolution itself belongs to the
        ' process callback.
        IOTDPMgr_ResolveSymbol = goOTProcessCallback.ResolveSymbolEx(tSymbolToResolve.sSymbol, tSymbolToResolve.sCountry, tSymbolToResolve.sExchange, tSymbolToResolve.nSymbolType, tRefSymbol, tSymbolResolved)
    End Function

    Private Function IOTDPMgr_GetFundamentalsSingle(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByVal nFundamental As DrasaDex.enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Single() Implements DrasaDex.IOTDPMgr.GetFundamentalsSingle
        Return goOmniScans.GetFundamentalsSingle(sSymbol, sCountry, sExchange, nSymbolType, nFundamental, adDates, nNumRec)
    End Function

    Private Function IOTDPMgr_GetFundamentalsDate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByVal nFundamental As DrasaDex.enuFundamentalHistoricalField, ByVal adDates() As Date, ByVal nNumRec As Integer) As Date() Implements DrasaDex.IOTDPMgr.GetFundamentalsDate
        Return goOmniScans.GetFundamentalsDate(sSymbol, sCountry, sExchange, nSymbolType, nFundamental, adDates, nNumRec)
    End Function
#End Region

#Region "Companion-Only Interface"
    ''' <summary>
    ''' These fields are shared by every instance and have no locking. The value read is simply
    ''' whatever was set last.
    ''' </summary>
    Private Shared msCurrentPlottingGroup As String
    Private Shared msCurrentplottingSymbol As String

    ''' <summary>
    ''' If the filtered exception handler catches, the error is logged and the getter falls through,
    ''' returning Nothing.
    ''' </summary>
    Public Shared Property CurrentPlottingGroup() As String
        Get
            Dim sError As String = String.Empty
            Try
                Return msCurrentPlottingGroup
            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal value As String)
            msCurrentPlottingGroup = value
        End Set
    End Property

    Public Shared Property CurrentPlottingSymbol() As String
        Get
            Dim sError As String = String.Empty
            Try
                Return msCurrentplottingSymbol
            Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
                LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
            End Try
        End Get
        Set(ByVal value As String)
            msCurrentplottingSymbol = value
        End Set
    End Property
#End Region

#Region "Private"

    ' used to insure data request are done on main thread
    Private Delegate Function GetDPDelegate(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByRef tDPSymbol As DrasaDex.tSymbol, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean, ByVal bKeepReference As Boolean, ByRef oData As CRTData) As DrasaDex.IOTDP

    ''' <summary>
    ''' Marshals onto the synchronisation form's thread, then settles on the symbol to use and takes
    ''' a data reference. It loads and downloads data when needed and returns the data point for the
    ''' requested periodicity and compression.
    ''' </summary>
    Private Function GetDP(ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType, ByRef tDPSymbol As DrasaDex.tSymbol, ByVal nPeriodicity As DrasaDex.enuPeriodicity, ByVal nCompression As Short, ByVal bUselDP As Boolean, ByVal bKeepReference As Boolean, ByRef oData As CRTData) As DrasaDex.IOTDP
        Dim tNewSymbol As DrasaDex.tSymbol
        Dim bDataLoadDone As Boolean
        Dim bLDPValid As Boolean
        Dim oDP As DrasaDex.IOTDP
        ' A Static local persists across calls on this instance. While a load or download is
        ' running, any call that reaches this point skips straight to returning what is already
        ' there.
        Static sbDownload As Boolean

        ' Invoke copies ByRef values only into the argument array, so tDPSymbol (element 4) and
        ' oData (element 9) are read back from it afterwards.
        If gfrmThreadSynch.InvokeRequired Then
            Dim vArgs() As Object = New Object() {sSymbol, sCountry, sExchange, nSymbolType, tDPSymbol, nPeriodicity, nCompression, bUselDP, bKeepReference, oData}
            Dim vRet As Object = gfrmThreadSynch.Invoke(mdelGetDP, vArgs)
            tDPSymbol = CType(vArgs(4), DrasaDex.tSymbol)
            oData = CType(vArgs(9), CRTData)
            Return CType(vRet, DrasaDex.IOTDP)
        End If


        ' The $INDEX, $SECTOR, $GROUP and $SUBGROUP placeholders skip the list check and are
        ' always resolved.
        If Not IsIndexSymbol(sSymbol) Then
            ' A symbol that the data server already lists is used exactly as given. bLDPValid
            ' stays False, which blocks the forced reload further down.
            If goDataServer.IsSymbolInListEx(sSymbol, sCountry, sExchange, nSymbolType, Nothing) Then
                GoTo GetDP_GOTNEWSYMBOLS
            End If
        End If

        ' A symbol that cannot be resolved gives Nothing, and no data reference is taken.
        If Not goOTProcessCallback.ResolveSymbolEx(sSymbol, sCountry, sExchange, nSymbolType, tDPSymbol, tNewSymbol) Then
            Return Nothing
        Else
            bLDPValid = True
        End If

        GoTo GetDP_Continue

GetDP_GOTNEWSYMBOLS:
        tNewSymbol.sSymbol = sSymbol
        tNewSymbol.sCountry = sCountry
        tNewSymbol.sExchange = sExchange
        tNewSymbol.nSymbolType = nSymbolType
GetDP_Continue:
        ' KeepGetReference pairs with FreeDataReference. The plain reference is released at the
        ' end of this method.
        If bKeepReference Then
            oData = goDataServer.KeepGetReference(tNewSymbol.sSymbol, tNewSymbol.sCountry, tNewSymbol.sExchange, tNewSymbol.nSymbolType)
        Else
            oData = goDataServer.GetReference(tNewSymbol.sSymbol, tNewSymbol.sCountry, tNewSymbol.sExchange, tNewSymbol.nSymbolType, Nothing)
        End If

        ' In an RT profile, a symbol taken directly from the list gets no loading. It goes
        ' straight to reading the data point.
        If goProfile.IsRTProfile And Not bLDPValid Then GoTo GetDP_Done

        oDP = oData.DPObject(nPeriodicity, nCompression)
        ' What counts as ready depends on the profile. RT checks that data was requested, while
        ' other profiles check that loading finished.
        If goProfile.IsRTProfile Then
            bDataLoadDone = oData.DataRequestedPC(nPeriodicity, nCompression)
        Else
            bDataLoadDone = oData.DataLoadDonePC(nPeriodicity, nCompression)
        End If

        If sbDownload Then GoTo GetDP_Done

        ' With no data point yet, loading is always attempted. With a loaded data point, loading
        ' is attempted again only for a resolved symbol whose reference is kept. For example, a
        ' listed symbol with loaded data goes straight to GetDP_Done.
        If Not oDP Is Nothing Then
            If bDataLoadDone = False Then GoTo GetNewDP_Skip 'Need to load the data
            If Not (bLDPValid And bKeepReference) Then GoTo GetDP_Done  'The Data has been loaded, cant try to load it again without the lDP
        End If
GetNewDP_Skip:

        Try
            sbDownload = True

            ' RT mode loads from the symbol's path name and index. Every other mode calls LoadData
            ' with an empty path and index 0.
            If goProfile.ProfileMode = enuProfileMode.enuRT Then
                'rt mode -> load data even when not loaded
                Dim oSym As CSymbol
                oSym = New CSymbol
                Try
                    oSym.SymType = tNewSymbol.nSymbolType
                    oSym.SetSymbol(tNewSymbol.sSymbol, "CDPMgr.GetDP")
                    oData.LoadData(oSym.PathName, oSym.PathIndex)
                Finally
                    If Not oSym Is Nothing Then oSym.Dispose()
                End Try
            Else
                oData.LoadData("", 0)
            End If

            ' A download is attempted only in update mode, for an RT profile or a profile with
            ' intraday periodicities, and only while the RT service is connected.
            If goGlobals.Mode = enuMode.UPDATE_MODE Then
                If goProfile.IsRTProfile Or goProfile.HasIntradayPeriodicities Then

                    If goDataServer.RTConnected(enuService.enuServiceAll) Then
                        ' An EOD profile enables the data server and clears its EOD flag only for
                        ' the download. The outer Finally restores both, even if the request
                        ' throws.
                        If goProfile.IsEODProfile Then
                            goDataServer.Enabled = True
                            goDataServer.EOD = False
                        End If

                        Try
                            'Contact RT to upgrade data
                            goProcess.ProcessMajor = TL("%1: Downloading data...", tNewSymbol.sSymbol)
                            ' A handle of 0 means none is open yet, and requesting missing data
                            ' needs one.
                            If oData.Handle = 0 Then
                                goDataServer.OpenHandle(oData, tNewSymbol.sSymbol, tNewSymbol.sCountry, tNewSymbol.sExchange, tNewSymbol.nSymbolType, "CDPMgr.GetDP")
                            End If
                            Try
                                oData.RequestAllMissingData(True, 90, goProfile.IsRTProfile, True)
                            Finally
                                ' In an EOD profile the handle is closed again even if the request
                                ' fails. RT profiles keep it open.
                                If goProfile.IsEODProfile Then
                                    goDataServer.CloseHandle(oData, True, "CDPMgr.GetDP")
                                End If
                            End Try
                            goProcess.ProcessMajor = TL("%1: Downloading data done.", tNewSymbol.sSymbol)

                        Finally
                            If goProfile.IsEODProfile Then
                                goDataServer.Enabled = False
                                goDataServer.EOD = True
                            End If
                        End Try
                    End If
                End If
            End If

        Finally
            ' Cleared in Finally so that a failed load does not leave later calls skipping their
            ' loads for good.
            sbDownload = False
        End Try

GetDP_Done:
        ' Read again so that the result reflects any load or download done above.
        oDP = oData.DPObject(nPeriodicity, nCompression)
        If Not bKeepReference Then
            ' Without a kept reference, the caller gets a copy and the reference taken above is
            ' released at once.
            oDP = oData.DPObject(nPeriodicity, nCompression).Copy
            goDataServer.FreeReference(oData, Nothing)
        Else
            oDP = oData.DPObject(nPeriodicity, nCompression)
        End If

        Return oDP
    End Function

    Private Function IsIndexSymbol(ByVal sSymbol As String) As Boolean
        ' Matches only the whole, case-sensitive names. "$SECTOR" becomes "|$SECTOR|" and is
        ' found, while "$SEC" or an empty string does not match.
        Return "|$INDEX|$SECTOR|$GROUP|$SUBGROUP|".IndexOf("|" + sSymbol + "|") >= 0
    End Function

#End Region

#Region "CDPMgr"
    ''' <summary>
    ''' Returns True when the first list whose name matches, ignoring case, holds the symbol. An
    ''' empty country or exchange and a type of -1 act as wildcards. If scans are not installed, the
    ''' list is missing or an exception is filtered, it returns False.
    ''' </summary>
    Public Function SymbolExistsInScanList(ByVal sListName As String, ByVal sSymbol As String, ByVal sCountry As String, ByVal sExchange As String, ByVal nSymbolType As DrasaDex.enuSymbolType) As Boolean
        Dim bRet As Boolean
        Dim tSymbols() As DrasaDex.tSymbol
        Dim nNumSym As Integer
        Dim oSymList As ZalneVo.CSymbolList
        Dim sError As String = String.Empty

        'Catch all to prevent hard crash
        Try
            If Not goOmniScans.IsInstalled Then Exit Try

            Dim bOK As Boolean
            Dim i As Integer
            Dim oLists As ZalneVo.CSymbolListCollection = goOmniScans.GetListsReferences(False, "")
            ' List names are compared as text, so "Watch" and "WATCH" both select the first list
            ' with that name.
            For i = 0 To oLists.Count - 1
                If StrComp(oLists(i).ListName, sListName, CompareMethod.Text) = 0 Then
                    oSymList = oLists(i)
                    Exit For
                End If
            Next

            If oSymList Is Nothing Then Exit Try

            bOK = oSymList.GetSymbolsUsedInVb60(tSymbols, nNumSym)
            For i = 0 To nNumSym - 1
                ' For example, symbol "ibm" with an empty country, an empty exchange and type -1
                ' matches an entry for IBM on any exchange and of any type.
                If StrComp(tSymbols(i).sSymbol, sSymbol, CompareMethod.Text) = 0 And _
                   (StrComp(tSymbols(i).sCountry, sCountry, CompareMethod.Text) = 0 Or Len(sCountry) = 0) And _
                   (StrComp(tSymbols(i).sExchange, sExchange, CompareMethod.Text) = 0 Or Len(sExchange) = 0) And _
                   (tSymbols(i).nSymbolType = nSymbolType Or nSymbolType = -1) Then
                    bRet = True
                    Exit Try
                End If
            Next
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sError)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sError, False)
        End Try

        Return bRet
    End Function

#End Region

End Class
