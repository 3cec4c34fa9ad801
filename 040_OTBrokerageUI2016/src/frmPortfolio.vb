Imports System.Windows.Forms
Imports DrasaDex

' The portfolio window of the brokerage UI in its plainest form (the library's own forms are not in the files):
' the broker manager's brokers (select and connect), the default broker's accounts (an account added becomes the
' default one) and open positions, and a market order for a symbol placed on the default account. Shown by the broker manager's Show*Info and EditSettings.
Public Class frmPortfolio
    Inherits Form

    ''' <summary>
    ''' The single shared window; a later ShowPortfolio call reuses it and ignores its manager
    ''' argument, so moManager stays the first one passed in.
    ''' </summary>
    Private Shared mfrmOpen As frmPortfolio
    Private ReadOnly moManager As IBrokerManager
    Public ReadOnly cmbBroker As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
    Public ReadOnly cmdConnect As New Button With {.Text = TL("Connect"), .AutoSize = True}
    Public ReadOnly txtAccount As New TextBox With {.Width = 100}
    Public ReadOnly txtCash As New TextBox With {.Width = 80, .Text = "100000"}
    Public ReadOnly cmdAddAccount As New Button With {.Text = TL("Add Account"), .AutoSize = True}
    Public ReadOnly lvAccounts As New ListView With {.View = View.Details, .FullRowSelect = True, .Dock = DockStyle.Fill}
    Public ReadOnly lvPositions As New ListView With {.View = View.Details, .FullRowSelect = True, .Dock = DockStyle.Fill}
    Public ReadOnly txtSymbol As New TextBox With {.Width = 80}
    Public ReadOnly cmbAction As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 90}
    Public ReadOnly txtQuantity As New TextBox With {.Width = 60, .Text = "100"}
    Public ReadOnly cmdPlace As New Button With {.Text = TL("Place Order"), .AutoSize = True}
    Public ReadOnly lblStatus As New Label With {.AutoSize = True}

    ' The one portfolio window, brought up to date and to the front
    Public Shared Function ShowPortfolio(oManager As IBrokerManager) As frmPortfolio
        ' Closing a modeless form disposes it, so a closed window is built again rather than
        ' shown.
        If mfrmOpen Is Nothing OrElse mfrmOpen.IsDisposed Then mfrmOpen = New frmPortfolio(oManager)
        mfrmOpen.RefreshPortfolio()
        mfrmOpen.Show()
        mfrmOpen.BringToFront()
        Return mfrmOpen
    End Function

    Public Sub New(oManager As IBrokerManager)
        moManager = oManager
        Text = TL("Portfolio")
        Width = 640 : Height = 420
        ' The combo holds the enum values themselves, which lets cmdPlace_Click cast SelectedItem
        ' straight back; index 0 makes Buy the default.
        cmbAction.Items.AddRange({IOrder.enuOrderAction.enuBuy, IOrder.enuOrderAction.enuSell, IOrder.enuOrderAction.enuSellShort, IOrder.enuOrderAction.enuCover})
        cmbAction.SelectedIndex = 0
        lvAccounts.Columns.Add(TL("Account"), 120) : lvAccounts.Columns.Add(TL("Cash"), 100) : lvAccounts.Columns.Add(TL("Buying Power"), 100)
        lvPositions.Columns.Add(TL("Account"), 120) : lvPositions.Columns.Add(TL("Symbol"), 80) : lvPositions.Columns.Add(TL("Quantity"), 80)
        lvPositions.Columns.Add(TL("Pending Buy"), 90) : lvPositions.Columns.Add(TL("Pending Sell"), 90)
        Dim pnlBroker As New FlowLayoutPanel With {.Dock = DockStyle.Top, .AutoSize = True}
        pnlBroker.Controls.AddRange({New Label With {.Text = TL("Broker:"), .AutoSize = True}, cmbBroker, cmdConnect, New Label With {.Text = TL("Account:"), .AutoSize = True}, txtAccount, txtCash, cmdAddAccount})
        Dim pnlOrder As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .AutoSize = True}
        pnlOrder.Controls.AddRange({New Label With {.Text = TL("Symbol:"), .AutoSize = True}, txtSymbol, cmbAction, txtQuantity, cmdPlace, lblStatus})
        Dim oSplit As New SplitContainer With {.Dock = DockStyle.Fill, .Orientation = Orientation.Horizontal}
        oSplit.Panel1.Controls.Add(lvAccounts) : oSplit.Panel2.Controls.Add(lvPositions)
        ' Controls added later are docked first, so the broker bar takes the top, the order bar
        ' the bottom, and the split fills the rest.
        Controls.AddRange({oSplit, pnlOrder, pnlBroker})
        Dim asBrokers() As String = Nothing
        moManager.BrokerList(asBrokers)
        cmbBroker.Items.AddRange(asBrokers)
        ' The selection is made before the handler is attached, so building the form neither calls
        ' SetDefaultBroker nor refreshes; only later changes by the user do.
        If moManager.DefaultBroker IsNot Nothing Then cmbBroker.SelectedItem = moManager.DefaultBroker.Name
        AddHandler cmbBroker.SelectedIndexChanged, AddressOf cmbBroker_SelectedIndexChanged
        AddHandler cmdConnect.Click, AddressOf cmdConnect_Click
        AddHandler cmdAddAccount.Click, AddressOf cmdAddAccount_Click
        AddHandler cmdPlace.Click, AddressOf cmdPlace_Click
    End Sub

    ' Accounts and positions of the default broker as they stand now
    Public Sub RefreshPortfolio()
        ' Both lists are cleared before the broker check, so with no default broker the window
        ' shows them empty.
        lvAccounts.Items.Clear() : lvPositions.Items.Clear()
        Dim oClient As IBrokerClient = moManager.DefaultBroker
        If oClient Is Nothing Then Exit Sub
        ' Connect stays enabled only while the default broker is disconnected.
        cmdConnect.Enabled = Not oClient.Connected
        For Each oAccount In oClient.AccountCollection.Accounts
            ' N2 gives two decimals with the current culture's grouping, e.g. 100000 shows as
            ' 100,000.00 under en-US.
            lvAccounts.Items.Add(New ListViewItem({oAccount.AccountName, oAccount.CurrentCash.ToString("N2"), oAccount.CurrentBP.ToString("N2")}))
        Next
        For Each oPosition In oClient.OpenPositionCollection.SubPositions
            lvPositions.Items.Add(New ListViewItem({oPosition.AccountName, oPosition.Symbol, oPosition.AggregateQuantity.ToString(), oPosition.PendingBuyQuantity.ToString(), oPosition.PendingSellQuantity.ToString()}))
        Next
    End Sub

    Private Sub cmbBroker_SelectedIndexChanged(sender As Object, e As EventArgs)
        Dim sError As String = ""
        ' The lists are refreshed whether or not the switch succeeded, so they show whichever
        ' broker is the default afterwards; a success leaves any older status text.
        If Not moManager.SetDefaultBroker(CStr(cmbBroker.SelectedItem), True, sError) Then lblStatus.Text = sError
        RefreshPortfolio()
    End Sub

    Private Sub cmdConnect_Click(sender As Object, e As EventArgs)
        Dim oClient As IBrokerClient = moManager.DefaultBroker
        Dim sError As String = ""
        ' The client's own stored user, password and name are reused; the label shows Connected on
        ' success or the returned error text.
        lblStatus.Text = If(oClient.Connect(oClient.UserID, oClient.Password, oClient.Name, "", 0, 0, "", "", 60, 0, "", "", "", "", False, sError), TL("Connected"), sError)
        RefreshPortfolio()
    End Sub

    Private Sub cmdAddAccount_Click(sender As Object, e As EventArgs)
        Dim sError As String = ""
        ' The typed text serves as both of the first two arguments; Val reads the leading number
        ' of the cash box, so 1500x gives 1500 and abc gives 0.
        If Not moManager.DefaultBroker.AddAccount(txtAccount.Text, txtAccount.Text, Val(txtCash.Text), Nothing, 1, True, Now, sError) Then lblStatus.Text = sError
        RefreshPortfolio()
    End Sub

    ' A market day order for the symbol on the default account
    Private Sub cmdPlace_Click(sender As Object, e As EventArgs)
        Dim oClient As IBrokerClient = moManager.DefaultBroker
        Dim sToken As String = ""
        ' The symbol is trimmed and upper-cased, e.g. " msft " becomes MSFT; with no default
        ' account the name is empty, and a non-numeric quantity becomes 0.
        Dim oOrder As New CTypePlaceOrderDetails With {.sAccountName = If(oClient.DefaultAccount Is Nothing, "", oClient.DefaultAccount.AccountName), .sSymbol = txtSymbol.Text.Trim().ToUpperInvariant(),
            .nPeriodicity = enuPeriodicity.enuPeriodDaily, .nCompression = 1, .nOrderAction = CType(cmbAction.SelectedItem, IOrder.enuOrderAction), .nOrderType = IOrder.enuOrderType.enuMarket,
            .nOrderTIF = IOrder.enuTimeInForce.enuDay, .sOrderRoute = "Default", .fQuantity = CSng(Val(txtQuantity.Text))}
        ' PlaceOrder fills sToken through its ByRef argument, and TL is given it for the %1 in the
        ' message.
        lblStatus.Text = If(oClient.PlaceOrder(oOrder, sToken, Nothing), TL("Order %1 placed.", sToken), TL("The order was refused."))
        ' The refresh picks up the order's pending buy or sell quantity in the positions list.
        RefreshPortfolio()
    End Sub

End Class
