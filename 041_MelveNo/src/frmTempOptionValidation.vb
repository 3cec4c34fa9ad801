' Compares loaded option bid and ask prices with values from the historical option model for the
' data provider's symbol. It works either on one option typed into the form or on the legs of a
' trade plan's first step. InitForm must run before the form loads, because Load reads the shared
' loader object that InitForm fetches. The OK click loads files, opens the loader's write stream
' and fills mafReal and mafCalc. Callers then read the results through GetValues: one overload
' returns the raw arrays, the other lines them up with the provider's records.
Imports DrasaDex
Imports OTUtility2016
Imports OTVotingEngine2016
Public Class frmTempOptionValidation
    ''' <summary>
    ''' Data provider that supplies the symbol, record dates, closes and the option data used by
    ''' every calculation.
    ''' </summary>
    Dim moDp As COTDPBase
    Dim mafCalc() As Single
    ''' <summary>
    ''' Two rows filled by the OK click: row 0 is handed out as bids and row 1 as asks.
    ''' </summary>
    Dim mafReal()() As Single
    Dim mnBars As Integer
    ''' <summary>
    ''' Record index of the window's last bar, set by CalculateOption and used by the aligning
    ''' GetValues.
    ''' </summary>
    Dim mnEnd As Integer
    Dim mbTradePlan As Boolean
    ''' <summary>
    ''' Shared loader instance; it holds the last-used settings that Load puts back into the
    ''' controls.
    ''' </summary>
    Dim moLoadoption As CTempLoadOpraOptionData
    Dim mdEndDate As Date
    ''' <summary>
    ''' Combo index recorded by the SelectedIndexChanged handler; cmdOK_Click uses it to look up the
    ''' template name.
    ''' </summary>
    Dim mnSelectedPlan As Integer
    Dim moTradeplan As ITradePlan


    Public Sub InitForm(ByVal oDp As COTDPBase, ByVal bTradePlan As Boolean)
        Const sPROCEDURE As String = "InitForm"
        Dim sMsg As String = String.Empty

        Try
            moDp = oDp
            mbTradePlan = bTradePlan
            ' Fetched here, before the form is shown, because Load and filltradeplan both read its
            ' stored settings.
            moLoadoption = CTempLoadOpraOptionData.GetInstance()

            ' The combo is filled only in trade-plan mode; in single-option mode Load hides it.
            If mbTradePlan = True Then
                filltradeplan()

            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub


    Private Sub filltradeplan()

        Dim lst = goBrokerManager.TradePlanManager.TemplateNames()
        For Each sTemplate In lst
            cmbTradeplan.Items.Add(sTemplate)

        Next
        ' Restores the plan picked last time. Setting SelectedIndex raises SelectedIndexChanged,
        ' so mnSelectedPlan picks up the same value.
        cmbTradeplan.SelectedIndex = moLoadoption.mnPlanIndex
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Const sPROCEDURE As String = "cmdOK_Click"
        Dim sMsg As String = String.Empty

        Try
            ' Files are loaded and the write stream is opened before either branch. The stream
            ' is closed once the branch has finished, on every path.
            moLoadoption.LoadOptionFiles(moDp)
            moLoadoption.OpenWriteStream(moDp.Symbol)
            Try
                If mbTradePlan = True Then
                    ' Only the long side of the chosen template is evaluated.
                    moTradeplan = goBrokerManager.TradePlanManager.TradePlanTemplate(CStr(cmbTradeplan.Items(mnSelectedPlan))).LongPlan
                    ProcessPlan()
                Else
                    mnBars = CTempLoadOpraOptionData.ParseInt(txtBars.Text)
                    ' Loads the real prices for the typed strike, expiry month and call/put flag,
                    ' going back mnBars bars. mdEndDate is passed along, and CalculateOption later
                    ' uses it to find the window's last record.
                    mafReal = moLoadoption.LoadOptionDataEX(moDp.Symbol, GetExpDate, CSng(txtStrike.Text), chkCall.Checked, mnBars, chkCopyLocal.Checked, mdEndDate)
                    ' Run after the load so that mnBars and mdEndDate are already set when the
                    ' model values are taken.
                    mafCalc = CalculateOption()
                End If
            Finally
                moLoadoption.CloseStream()
            End Try
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the arrays exactly as stored, without lining them up with records.
    ''' </summary>
    Public Sub GetValues(ByRef afBid() As Single, ByRef afAsk() As Single, ByRef afCalc() As Single)
        Const sPROCEDURE As String = "GetValues"
        Dim sMsg As String = String.Empty

        Try
            afBid = mafReal(0)
            afAsk = mafReal(1)
            afCalc = mafCalc
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Spreads the stored values over arrays that are one slot per provider record, and reports the
    ''' largest value in the window. Records outside mnEnd - mnBars through mnEnd stay 0.
    ''' </summary>
    Public Sub GetValues(ByRef afBid() As Single, ByRef afAsk() As Single, ByRef afCalc() As Single, ByRef fMax As Single)
        Const sPROCEDURE As String = "GetValues"
        Dim sMsg As String = String.Empty

        Try
            Dim afRBid(moDp.NumRec - 1) As Single
            Dim afrAsk(moDp.NumRec - 1) As Single
            Dim afRCalc(moDp.NumRec - 1) As Single
            Dim fRmax As Single
            Dim nBar As Integer
            Dim nClose As Single
            For nRec = 0 To moDp.NumRec - 1
                ' Negative lower bounds simply let the window start at record 0.
                If nRec >= (mnEnd - mnBars) AndAlso nRec <= mnEnd Then
                    ' The first record in the window takes the last element of each real array, so
                    ' those arrays are read from the back.
                    afRBid(nRec) = mafReal(0)(mafReal(0).Length - 1 - nBar)
                    afrAsk(nRec) = mafReal(1)(mafReal(1).Length - 1 - nBar)
                    nClose = Math.Max(afRBid(nRec), afrAsk(nRec))
                    ' The offset matches CalculateOption's fill. For example, with mnBars = 10 and
                    ' mnEnd = 4, records 0 to 4 read afCalc(6) to afCalc(10).
                    afRCalc(nRec) = mafCalc(nBar + Math.Max(0, mnBars - mnEnd))
                    ' fRmax starts at 0, so a window that holds only negative values reports 0.
                    If fRmax < Math.Max(nClose, afRCalc(nRec)) Then
                        fRmax = Math.Max(nClose, afRCalc(nRec))
                    End If
                    nBar += 1
                End If
            Next
            afBid = afRBid
            afAsk = afrAsk
            afCalc = afRCalc
            fMax = fRmax
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a single option from the form's inputs, loads its historical chain and copies the
    ''' modelled close for each record in the window into an array of mnBars + 1 values.
    ''' </summary>
    Private Function CalculateOption() As Single()
        Dim afCalc() As Single
        Dim colCall As New SortedList(Of Date, IOption())
        Dim colPut As New SortedList(Of Date, IOption())
        Dim oContract As IOptionContract
        Dim oOption As IOption
        Dim adtThisExp(0) As IOption
        Dim dtThisExp As Date
        Dim nStart As Integer

        dtThisExp = GetExpDate()
        ' The upper bound is mnBars, so the window holds mnBars + 1 slots, from mnEnd - mnBars
        ' through mnEnd.
        ReDim afCalc(mnBars)
        ' Both branches look up the record at 9:00 on the end date, since in the first branch the
        ' expiry equals mdEndDate.
        If dtThisExp = mdEndDate Then
            mnEnd = moDp.FindRecordByDate(dtThisExp.AddHours(9))
        Else
            mnEnd = moDp.FindRecordByDate(mdEndDate.AddHours(9))
        End If

        oOption = New COption
        With oOption
            .StrikePrice = CSng(txtStrike.Text)
            .UnderlyingSymbol = moDp.Symbol
            .Call = chkCall.Checked
            .ExpirationDate = GetExpDate()
            ' The OSI symbol is built from the same fields, so GetHistOptionContract below can
            ' find the contract under that symbol.
            .Symbol = modOptionsUtils.BuildOptionSymbolOSI(.Call, .UnderlyingSymbol, .ExpirationDate, .StrikePrice)
        End With
        adtThisExp(0) = oOption
        ' Only the chain matching the call/put flag gets an entry; the other list goes in empty.
        If chkCall.Checked = True Then
            colCall.Add(oOption.ExpirationDate, adtThisExp)
        Else
            colPut.Add(oOption.ExpirationDate, adtThisExp)
        End If
        moDp.OptionData.LoadHistChain(colCall, colPut)
        oContract = moDp.OptionData.GetHistOptionContract(oOption.Symbol)

        nStart = 0
        ' When the end record comes before mnBars, the copy starts part-way into afCalc. For
        ' example, with mnBars = 10 and mnEnd = 4, writing starts at index 6, leaving indexes 0 to
        ' 5 at 0.
        If mnEnd < mnBars Then
            nStart = mnBars - mnEnd
        End If
        ' nStart is reused as the write index, so each record goes to the next slot.
        For nRec = TIIf(nStart > 0, 0, mnEnd - mnBars) To mnEnd
            afCalc(nStart) = oContract.HistClose(moDp, nRec)
            nStart += 1
        Next


        Return afCalc

    End Function
    ''' <summary>
    ''' Reads txtExp as month/year, for example "03/2024", which is the format Load writes. Text
    ''' without a "/" fails at asText(1).
    ''' </summary>
    Private Function GetExpDate() As Date
        Dim asText() As String
        Dim nMonth As Integer
        Dim nYear As Integer
        asText = txtExp.Text.Split("/"c)
        nMonth = CTempLoadOpraOptionData.ParseInt(asText(0))
        nYear = CTempLoadOpraOptionData.ParseInt(asText(1))
        ' Day 1 of the month is only the starting point passed to MakeMonthThirdSaturday.
        Dim dtExp As New Date(nYear, nMonth, 1)
        Return MakeMonthThirdSaturday(dtExp)
    End Function


    ''' <summary>
    ''' Puts the loader's stored settings back into the controls. In trade-plan mode it hides the
    ''' single-option inputs and moves the plan combo under Label1; chkCopyLocal stays visible
    ''' because both modes use it.
    ''' </summary>
    Private Sub frmTempOptionValidation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Const sPROCEDURE As String = "frmTempOptionValidation_Load"
        Dim sMsg As String = String.Empty

        Try
            txtBars.Text = moLoadoption.mnBars.ToString()
            txtExp.Text = moLoadoption.mdExpDate.Month.ToString("00") & "/" & moLoadoption.mdExpDate.Year.ToString("0000")
            txtStrike.Text = moLoadoption.mfStrike.ToString
            chkCall.Checked = moLoadoption.mbCall
            chkCopyLocal.Checked = moLoadoption.mbCopyLocal
            If mbTradePlan = True Then
                Label2.Visible = False
                Label3.Visible = False
                txtBars.Visible = False
                txtExp.Visible = False
                txtStrike.Visible = False
                chkCall.Visible = False
                Label1.Text = "Select Tradeplan"
                cmbTradeplan.Left = Label1.Left
                cmbTradeplan.Top = Label1.Bottom + 5
                ' Selected again here because filltradeplan ran before the controls were laid out.
                cmbTradeplan.SelectedIndex = moLoadoption.mnPlanIndex
            Else

                cmbTradeplan.Visible = False
            End If
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try

    End Sub

    Private Sub cmbTradeplan_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbTradeplan.SelectedIndexChanged
        Const sPROCEDURE As String = "filltradeplan"
        Dim sMsg As String = String.Empty

        Try
            ' cmdOK_Click reads this value; the combo itself is not read at that point.
            mnSelectedPlan = cmbTradeplan.SelectedIndex

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, True)
        End Try
    End Sub

    ''' <summary>
    ''' Walks every record for each condition of the plan's first step. At each option cycle's close
    ''' it rebuilds the legs, and per record it adds up the legs' real and modelled values. The
    ''' arrays are shared by all conditions, so values from different conditions add together.
    ''' </summary>
    Private Sub ProcessPlan()
        Const sPROCEDURE As String = "ProcessPlan"
        Dim sMsg As String = String.Empty

        Try

            Dim mcolPositions As New SortedList(Of Integer, CPosition)
            Dim mcolOptionData As New SortedList(Of Integer, IOptionContract)
            Dim afCalc(moDp.NumRec - 1) As Single
            Dim afReal(1)() As Single
            Dim blNewCycle As Boolean
            Dim dtThirdSat, dtCycleClose As Date
            Dim nRoll As Integer
            Dim oCurrentTradeCondition As ITradeCondition
            Dim oOption As IOptionContract = Nothing
            Dim oPlanOrder As ITradePlanOrder
            Dim oPosition As CPosition = Nothing
            Dim oTradeStep As ITradeStep

            afReal(0) = New Single(moDp.NumRec - 1) {}
            afReal(1) = New Single(moDp.NumRec - 1) {}
            ' Stored so that the next InitForm or Load preselects this plan.
            moLoadoption.mnPlanIndex = mnSelectedPlan
            ' Nothing is calculated unless the plan is at step 0; in that case mafReal and mafCalc
            ' keep their earlier contents.
            If moTradeplan.CurrentStep = 0 Then
                oTradeStep = moTradeplan.Steps(moTradeplan.CurrentStep)
                For Each oCurrentTradeCondition In oTradeStep.Conditions
                    ' The first cycle closes nRoll days before the MakeMonthThirdSaturday date for
                    ' the first record's month, moved to a trade date at 9:00. If that falls
                    ' before the first record, the next month's date is used.
                    dtThirdSat = MakeMonthThirdSaturday(moDp.Date(0))
                    nRoll = oCurrentTradeCondition.Orders()(0).OptionRoll
                    dtCycleClose = dtThirdSat.AddDays(-nRoll)
                    dtCycleClose = moDp.TradePeriodPC.MakeTradeDate(dtCycleClose.AddHours(9)).Date
                    If dtCycleClose.Date < moDp.Date(0).Date Then
                        dtThirdSat = MakeMonthThirdSaturday(moDp.Date(0).AddMonths(1))
                        dtCycleClose = dtThirdSat.AddDays(-nRoll)
                        dtCycleClose = moDp.TradePeriodPC.MakeTradeDate(dtCycleClose.AddHours(9)).Date
                    End If
                    For nRec = 0 To moDp.NumRec - 1
                        blNewCycle = False
                        If nRec = 0 Then
                            blNewCycle = True
                        End If

                        ' Record 0 always builds positions; after that, legs are rebuilt on the
                        ' first record dated after the cycle close.
                        If nRec = 0 OrElse dtCycleClose.Date < moDp.Date(nRec).Date Then
                            For Each oPlanOrder In oCurrentTradeCondition.Orders()
                                ' Removing the leg first makes InitPlanPositions create a new
                                ' contract for this record rather than reuse the old one.
                                mcolOptionData.Remove(oPlanOrder.LegID)
                                mcolPositions.Remove(oPlanOrder.LegID)
                                Call InitPlanPositions(oPlanOrder, nRec, oOption, mcolOptionData, mcolPositions, oPosition)
                                If nRec > 0 Then
                                    blNewCycle = True
                                End If
                            Next
                        End If
                        ' After a roll, the next close is worked out from the month after the
                        ' current record's date.
                        If blNewCycle AndAlso nRec > 0 Then
                            dtThirdSat = MakeMonthThirdSaturday(moDp.Date(nRec).AddMonths(1))
                            dtCycleClose = dtThirdSat.AddDays(-nRoll)
                            dtCycleClose = moDp.TradePeriodPC.MakeTradeDate(dtCycleClose.AddHours(9)).Date
                        End If
                        Me.GetPositionValue(mcolOptionData, mcolPositions, afReal, afCalc, nRec, chkCopyLocal.Checked)
                        ' Processes pending window messages every 80 records so the form keeps
                        ' responding during long runs.
                        If nRec Mod 80 = 0 Then
                            Application.DoEvents()
                        End If
                    Next
                Next
                mafReal = afReal
                mafCalc = afCalc

            End If

        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the current positions' values to slot nRec of each output array. An option leg adds its
    ''' loaded bid and ask, plus its modelled close. A position without a symbol adds the underlying
    ''' close to all three. A position whose symbol is set but is not an option adds nothing.
    ''' </summary>
    Private Sub GetPositionValue(ByVal colOptionData As SortedList(Of Integer, IOptionContract), ByVal colPosition As SortedList(Of Integer, CPosition), ByRef afReal()() As Single, ByRef afCalc() As Single, ByVal nRec As Integer, ByVal bCopyLocal As Boolean)
        Const sPROCEDURE As String = "GetPositionValue"
        Dim sMsg As String = String.Empty

        Try
            Dim oContract As IOptionContract = Nothing
            Dim oPosition As CPosition

            Dim dtstartdate As Date
            Dim afdata() As Single

            For nPositionIndex As Integer = 0 To colPosition.Count - 1
                oPosition = colPosition.Values(nPositionIndex)

                If oPosition.oSymbolX IsNot Nothing Then
                    If oPosition.oSymbolX.nSymbolType = enuSymbolType.enuSymbolTypeOption Then
                        oContract = colOptionData(oPosition.nLegID)
                        ' Loads the real bid/ask pair for this contract on this record's date:
                        ' afdata(0) goes to row 0 and afdata(1) to row 1.
                        afdata = moLoadoption.LoadOptionDataEX(moDp.Symbol, oContract, moDp.Date(nRec), bCopyLocal, dtstartdate)
                        afReal(0)(nRec) = afReal(0)(nRec) + afdata(0)
                        afReal(1)(nRec) = afReal(1)(nRec) + afdata(1)
                        afCalc(nRec) = afCalc(nRec) + oContract.HistClose(moDp, nRec)
                    End If
                Else
                    ' Bid, ask and model all use the same close here, so this leg adds the same
                    ' amount to each array.
                    afReal(0)(nRec) = afReal(0)(nRec) + moDp.Close(nRec)
                    afReal(1)(nRec) = afReal(1)(nRec) + moDp.Close(nRec)
                    afCalc(nRec) = afCalc(nRec) + moDp.Close(nRec)
                End If
            Next
        Catch ex As Exception When FilterNativeException(System.Runtime.InteropServices.Marshal.GetExceptionPointers(), sMsg)
            LogError(ex, Err.Number, Err.Description, ex.StackTrace & vbCrLf & vbCrLf & "NATIVE EXCEPTION INFO/STACK:" & vbCrLf & sMsg, False)
        End Try
    End Sub

    ''' <summary>
    ''' Makes sure a contract (for option orders) and a position exist for the order's leg, keyed by
    ''' LegID. Existing entries are reused. The ByRef oOption and oPosition hand the latest objects
    ''' back to the caller.
    ''' </summary>
    Private Sub InitPlanPositions(ByVal oOrder As ITradePlanOrder, ByVal nRec As Integer, ByRef oOption As IOptionContract, ByRef colOptionData As SortedList(Of Integer, IOptionContract), ByRef colPositions As SortedList(Of Integer, CPosition), ByRef oPosition As CPosition)
        If oOrder.OrderClass <> IOrder.enuOrderClass.enuStockFuture Then
            If colOptionData.ContainsKey(oOrder.LegID) Then
                oOption = colOptionData(oOrder.LegID)
            Else
                ' Created at record nRec, so the contract depends on when the roll happens. A
                ' Nothing result is not cached, and oOption stays Nothing.
                oOption = CBlockTradePlans.CreateOptionContractInOrder(oOrder, moDp, nRec)
                If oOption IsNot Nothing Then
                    colOptionData.Add(oOrder.LegID, oOption)
                End If
            End If
        End If

        ' Keyed by LegID, so a second order with the same leg shares one position.
        If colPositions.ContainsKey(oOrder.LegID) Then
            oPosition = colPositions(oOrder.LegID)
        Else
            oPosition = New CPosition
            ' Stock and future legs get a stock-type symbol for the provider's own symbol. Option
            ' legs get an option-type symbol only when a contract exists.
            If oOrder.OrderClass = IOrder.enuOrderClass.enuStockFuture Then
                oPosition.oSymbolX = New CSymbolX
                oPosition.oSymbolX.Initialize("", moDp.Symbol, moDp.Country, moDp.Exchange, enuSymbolType.enuSymbolTypeStock, 1, 0, 1, enuGlobalCurrencyIndicator.enuGlobalCurrencyNotPresent)
            Else
                oPosition.oSymbolX = New CSymbolX
                If oOption IsNot Nothing Then
                    oPosition.oSymbolX.Initialize(oOption.Contract.Symbol, moDp.Symbol, moDp.Country, moDp.Exchange, enuSymbolType.enuSymbolTypeOption, 1, 0, 1, enuGlobalCurrencyIndicator.enuGlobalCurrencyNotPresent)
                End If
            End If

            oPosition.nLegID = oOrder.LegID
            colPositions.Add(oOrder.LegID, oPosition)
        End If
    End Sub

    ''' <summary>
    ''' Links a leg's symbol to its leg ID; GetPositionValue uses the ID to find the leg's contract.
    ''' </summary>
    Public Class CPosition

        Public oSymbolX As CSymbolX
        Public nLegID As Integer

    End Class
End Class
