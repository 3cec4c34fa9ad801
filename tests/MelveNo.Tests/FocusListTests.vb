Imports System.Reflection
Imports System.Windows.Forms
Imports DrasaDex
Imports MelveNo
Imports OTUtility2016.modUtilityMain
Imports Xunit

' View > Focus List fills the profile's focus list through the command processor (add the symbols typed, remove or
' delete the data of the selected ones), and File > New makes a profile of the mode chosen (on the program StartTests starts,
' in a collection run after the tests that want no program started)
<Collection("FocusList.MenuTests")>
Public Class FocusListTests

    Public Sub New()
        If StartTests.moMain Is Nothing Then StartTests.moMain = modStart.StartProgram()
    End Sub

    ' View > Focus List shown
    Private Shared Function FocusList() As frmFocusList
        If Not Application.OpenForms.OfType(Of frmFocusList).Any(Function(f) f.Visible) Then OTToolbars2016.modMain.goToolbarExecute.ViewFocuslist()
        Return Application.OpenForms.OfType(Of frmFocusList).First()
    End Function

    Private Shared Function ListBox(ByVal frm As frmFocusList) As ListBox
        Return frm.Controls.OfType(Of ListBox).First()
    End Function

    ' A button of the window's bar clicked, then the commands it queued run
    Private Shared Sub Click(ByVal frm As frmFocusList, ByVal sButton As String)
        frm.Controls.OfType(Of ToolStrip).First().Items(sButton).PerformClick()
        goOTProcessCallback.ProcessCommands(True, True)
    End Sub

    Private Shared Function ProfileSymbols() As String()
        Dim atSymbols() As tSymbol = Nothing
        goProfile.GetProfileListSymbols("", atSymbols)
        Return atSymbols.Select(Function(t) t.sSymbol).ToArray()
    End Function

    ' The text of the message box that fAction shows (Mono's MessageBoxForm), answered with the button sAnswer
    Friend Shared Function MessageOf(ByVal fAction As Action, Optional ByVal sAnswer As String = "OK") As String
        Dim sText As String = Nothing
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim oBox As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible AndAlso f.GetType().Name = "MessageBoxForm")
                                 If oBox Is Nothing Then Exit Sub
                                 tmr.Stop()
                                 sText = CStr(oBox.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(oBox))
                                 oBox.BeginInvoke(Sub() oBox.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = sAnswer).PerformClick())
                             End Sub
        tmr.Start()
        fAction()
        tmr.Dispose()
        Return sText
    End Function

    ' A symbol typed and added is in the profile's focus list and the window, and its chart opens on a double click;
    ' selected and removed, it is gone from both
    <Fact>
    Public Sub FocusListAddsASymbolWhoseChartOpens_AndRemovesIt()
        CommandTests.NewProfile()
        IO.File.WriteAllLines(IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQF.csv"), {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0", "01/06/2021,10.5,12,10,11.75,1500,0"})
        Dim frm As frmFocusList = FocusList()
        frm.Controls("txtSymbols").Text = "qqf"
        Click(frm, "cmdAdd")
        Assert.Contains("QQF", ProfileSymbols())
        Assert.Contains("QQF", ListBox(frm).Items.Cast(Of String))

        ListBox(frm).SelectedItem = "QQF"
        ListBox(frm).GetType().GetMethod("OnDoubleClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(ListBox(frm), {EventArgs.Empty})
        goOTProcessCallback.ProcessCommands(True, True)
        Assert.Equal(2, StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQF").Chart.DP.NumRec)

        ListBox(frm).SelectedItem = "QQF"
        Click(frm, "cmdRemove")
        Assert.DoesNotContain("QQF", ProfileSymbols())
        Assert.Empty(ListBox(frm).Items)
    End Sub

    ' No symbol typed, or one already listed: the program's message, and the focus list stays as it was
    <Theory, InlineData(" ", "Please enter a symbol"), InlineData("qqe", "'QQE' is already in the focus list.")>
    Public Sub AddingNoSymbolOrOneAlreadyListedGivesTheProgramsMessage(ByVal sTyped As String, ByVal sMessage As String)
        CommandTests.NewProfile()
        goOTProcessCallback.frmFocusListSymbolExists("QQE", True, "")
        Dim frm As frmFocusList = FocusList()
        frm.Controls("txtSymbols").Text = sTyped
        Assert.Equal(sMessage, MessageOf(Sub() Click(frm, "cmdAdd")))
        Assert.Equal({"QQE"}, ProfileSymbols())
    End Sub

    ' Delete Data, confirmed: the selected symbol's data file is deleted and its open chart has no bars; it stays listed
    <Fact>
    Public Sub DeleteDataDeletesTheSelectedSymbolsStoredBars()
        CommandTests.NewProfile()
        Dim sFile As String = IO.Path.Combine(OTUtility2016.modAppUtils.AppPath(), "QQG.csv")
        IO.File.WriteAllLines(sFile, {"Date,Open,High,Low,Close,Volume,OpenInt", "01/05/2021,10,11,9.5,10.5,1000,0"})
        goOTProcessCallback.frmFocusListSymbolExists("QQG", True, "")
        goOTProcessCallback.CmdRequest(enuCommandId.enuFL_SetQuickChart, "QQG", enuProcessRequire.None)
        Dim frm As frmFocusList = FocusList()
        ListBox(frm).SelectedItem = "QQG"
        MessageOf(Sub() Click(frm, "cmdDeleteData"), "Yes")
        Assert.False(IO.File.Exists(sFile))
        Assert.Equal(0, StartTests.moMain.MdiChildren.OfType(Of frmChart).First(Function(f) f.Symbol = "QQG").Chart.DP.NumRec)
        Assert.Equal({"QQG"}, ProfileSymbols())
    End Sub

    ' An analysis that wrote a symbol's row has the open window show its signal (the row's refresh it asks for)
    <Fact>
    Public Sub AnAnalysisRowRefreshShowsTheSignalInTheWindow()
        CommandTests.NewProfile()
        goOTProcessCallback.frmFocusListSymbolExists("QQH", True, "")
        Dim frm As frmFocusList = FocusList()
        goGlobals.gdbProfile.Execute("UPDATE [FocusList] SET [Sig] = " & CInt(OTUtility2016.enuSignal.OTLong) & " WHERE [Symbol] = 'QQH'")
        goOTProcessCallback.frmFocusListRefreshRow("QQH", "", "", goProfile.SymbolTypeEnum)
        Assert.Equal("QQH" & vbTab & "Long", ListBox(frm).Items(0))
    End Sub

    ' A press, a move and a release on a focus list field, beside its label: the host hears each once
    <Fact>
    Public Sub AFieldsMouseActionsReachTheHostOnceEach()
        Dim nDown, nMove, nUp As Integer
        Using frm As New Form
            Dim oField As New ctlFLField
            AddHandler oField.FieldMouseDown, Sub(s, a) nDown += 1
            AddHandler oField.FieldMouseMove, Sub(s, a) nMove += 1
            AddHandler oField.FieldMouseUp, Sub(s, a) nUp += 1
            frm.Controls.Add(oField)
            frm.Show()
            Dim e As New MouseEventArgs(MouseButtons.Left, 1, 2, 1, 0)
            For Each sOnEvent As String In {"OnMouseDown", "OnMouseMove", "OnMouseUp"}
                GetType(Control).GetMethod(sOnEvent, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(oField, {e})
            Next
        End Using
        Assert.Equal({1, 1, 1}, {nDown, nMove, nUp})
    End Sub

    ' The first field of the built-in layout dragged past the end of its own row goes last, the row's keys kept 0 to 3
    <Fact>
    Public Sub AFieldDraggedToTheEndOfItsRowKeepsTheRowsKeys()
        Dim f As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic
        Dim oLayout As New CFLDynamic
        GetType(CFLDynamic).GetMethod("ResetToDefaultConfig", f).Invoke(oLayout, Nothing)
        Dim oSymbol As CFLField = oLayout.GetField(0, 0)
        Using oPnl As New Panel
            GetType(CFLDynamic).GetMethod("MoveField", f).Invoke(oLayout, {oPnl, oSymbol, 1000.0F, 0.0F, 16})
        End Using
        Dim oRows = CType(GetType(CFLDynamic).GetProperty("Rows", f).GetValue(oLayout), SortedList(Of Integer, SortedList(Of Integer, CFLField)))
        Assert.Same(oSymbol, oLayout.GetField(0, 3))
        Assert.Equal({0, 1, 2, 3}, oRows(0).Keys)
    End Sub

    ' View > Focus List opens the window below the main window's menus, which it leaves within reach
    <Fact>
    Public Sub ViewFocusListOpensTheWindowBelowTheMenus()
        CommandTests.NewProfile()
        FocusList().Hide()
        CType(GetType(mdiMain).GetProperty("mnuViewFL", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(StartTests.moMain), ToolStripMenuItem).PerformClick()
        Dim oMenus As MenuStrip = StartTests.moMain.MainMenuStrip
        Assert.False(FocusList().Bounds.IntersectsWith(oMenus.RectangleToScreen(oMenus.ClientRectangle)))
    End Sub

    ' File > New with the Test mode chosen: the profile is a test profile, and the File menu offers Import > Data File
    <Fact>
    Public Sub FileNewMakesATestProfileThatOffersImportDataFile()
        Dim sName As String = "N" & Guid.NewGuid.ToString("N").Substring(0, 8)
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 Dim oAsk As Form = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f.Visible AndAlso f.Name = "frmProfileNew")
                                 If oAsk Is Nothing Then Exit Sub
                                 tmr.Stop()
                                 oAsk.Controls("txtName").Text = sName
                                 CType(oAsk.Controls("cmbMode"), ComboBox).SelectedIndex = enuProfileMode.enuTest
                                 oAsk.BeginInvoke(Sub() CType(oAsk.AcceptButton, Button).PerformClick())
                             End Sub
        tmr.Start()
        Dim fItem As Func(Of String, ToolStripMenuItem) = Function(s) CType(GetType(mdiMain).GetProperty(s, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(StartTests.moMain), ToolStripMenuItem)
        fItem("mnuFileNew").Enabled = True
        fItem("mnuFileNew").PerformClick()
        goOTProcessCallback.ProcessCommands(True, True)
        tmr.Dispose()
        Assert.Equal(sName, goProfile.Name)
        Assert.True(goProfile.IsTestProfile)
        fItem("mnuFile").PerformClick()
        Assert.True(fItem("mnuFileImportDataFile").Available)
    End Sub

End Class
