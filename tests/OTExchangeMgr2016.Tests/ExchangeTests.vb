Imports System.Windows.Forms
Imports DrasaDex
Imports OTExchangeMgr2016
Imports OTUtility2016
Imports Xunit

' Edit > Exchange Information's Add: an exchange with its session saved to the exchanges database, read back,
' and its daily trade period following the session (a Tokyo exchange, its times kept in GMT). Part of the
' trade-period tests' class: the exchanges database is the part's one module-level connection.
Partial Public Class TradePeriodTests

    <Fact>
    Public Sub ExchangeSavedWithItsSessionIsReadBackAndTradedOn()
        Dim oMgr As New CTradePeriodMgr
        oMgr.Initialize(IO.Path.Combine(IO.Path.GetTempPath(), "exch_" & Guid.NewGuid.ToString("N") & ".otd"), "US", "NYSE", "")
        Dim oNew As New CExchange With {.Country = "JP", .Name = "TSEX", .Description = "Test", .TimeZone = enuNSTimeZone.enuTZTokyo}
        oNew.AddSession(vbMonday, 9, 0, vbMonday, 15, 0, "Mon")
        oNew.Save()

        Dim oRead As New CExchange
        Assert.True(oRead.Load("JP", "TSEX"))
        Assert.Equal(enuNSTimeZone.enuTZTokyo, oRead.TimeZone)
        Assert.Equal(1, oRead.SessionCount)
        Assert.Equal(vbMonday, oRead.GetSessionStartWDay(0))
        Assert.Equal(TimeSerial(15, 0, 0).TimeOfDay, oRead.GetSessionEndTime(0).TimeOfDay)
        ' Tuesday's date falls back on Monday's close, the one session of the week
        Dim oTP As INSTradePeriodPC = oMgr.GetReference(Nothing, "JP", "TSEX", enuPeriodicity.enuPeriodDaily, 1, enuNSTimeZone.enuTZInvalid, Nothing)
        Assert.Equal(#3/8/2021#, oTP.MakeTradeDate(#3/9/2021 12:00:00 PM#).Date)
        oMgr.Terminate()
    End Sub

    ' The dialog of the type, which fShow opens modally, handled by fStep once it shows; message boxes answered
    Private Shared Sub WhileShown(ByVal sType As String, ByVal fShow As Action, ByVal fStep As Action(Of Form))
        Dim oTimer As New Timer With {.Interval = 100}
        AddHandler oTimer.Tick, Sub()
                                    For Each oForm As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible).ToList()
                                        If oForm.GetType().Name = "MessageBoxForm" Then
                                            oForm.BeginInvoke(Sub() oForm.Controls.OfType(Of Button).First().PerformClick())
                                        ElseIf oForm.GetType().Name = sType AndAlso fStep IsNot Nothing Then
                                            Dim fNow As Action(Of Form) = fStep
                                            fStep = Nothing
                                            oForm.BeginInvoke(Sub() fNow(oForm))
                                        End If
                                    Next
                                End Sub
        oTimer.Start()
        fShow()
        oTimer.Dispose()
    End Sub

    ' A manager over a new exchanges database that holds the exchange O'Hare too
    Private Shared Function ManagerWithOHare(ByVal sDB As String, ByVal sDefaultExchange As String) As CTradePeriodMgr
        Dim oMgr As New CTradePeriodMgr
        oMgr.Initialize(sDB, "US", sDefaultExchange, "")
        Dim oNew As New CExchange With {.Country = "US", .Name = "O'Hare", .Description = "Test", .TimeZone = enuNSTimeZone.enuTZEastern}
        oNew.AddSession(vbMonday, 9, 30, vbMonday, 16, 0, "Mon")
        oNew.Save()
        Return oMgr
    End Function

    ' Edit > Exchange Information opens and shows a default exchange whose name holds an apostrophe
    <Fact>
    Public Sub ExchangeDialogShowsADefaultExchangeWithAnApostrophe()
        Dim oMgr As CTradePeriodMgr = ManagerWithOHare(IO.Path.Combine(IO.Path.GetTempPath(), "exch_" & Guid.NewGuid.ToString("N") & ".otd"), "O'Hare")
        Dim sShown As String = Nothing
        WhileShown("frmExchangeEdit", Sub() oMgr.DoExchangeSettings(False), Sub(f)
                                                                          sShown = f.Controls.Find("lblExchangeName", True)(0).Text
                                                                          CType(f.Controls.Find("cmdClose", True)(0), Button).PerformClick()
                                                                      End Sub)
        Assert.Equal("O'Hare", sShown)
        oMgr.Terminate()
    End Sub

    ' Edit > Holiday Information: Remove takes off the holiday of an exchange whose name holds an apostrophe
    <Fact>
    Public Sub HolidayOfAnExchangeWithAnApostropheIsRemoved()
        Dim sDB As String = IO.Path.Combine(IO.Path.GetTempPath(), "exch_" & Guid.NewGuid.ToString("N") & ".otd")
        Dim oMgr As CTradePeriodMgr = ManagerWithOHare(sDB, "NYSE")
        Dim oDB As New CADOConnection("Data Source=" & sDB)
        oDB.Execute("PARAMETERS pName Text, pStart DateTime, pEnd DateTime; INSERT INTO [Holidays] ([Country], [Exchange], [Start Time], [End Time], [Fenvelio]) VALUES ('US', pName, pStart, pEnd, 0)", "O'Hare", #12/24/2021 5:00:00 AM#, #12/25/2021 4:59:00 AM#)

        WhileShown("frmExchangeHolidayEdit", Sub() oMgr.DoHolidaySettings(), Sub(f)
                                                                             CType(f.Controls.Find("lstExchanges", True)(0), ListBox).SelectedItem = "O'Hare"
                                                                             CType(f.Controls.Find("cmdRemove", True)(0), Button).PerformClick()
                                                                             CType(f.Controls.Find("cmdClose", True)(0), Button).PerformClick()
                                                                         End Sub)
        Assert.Equal(0, CInt(oDB.ExecuteScalar("SELECT COUNT(*) FROM [Holidays]")))
        oDB.Close()
        oMgr.Terminate()
    End Sub

End Class
