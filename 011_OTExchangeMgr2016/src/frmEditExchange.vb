Option Explicit On

Imports DrasaDex

' Adds or edits one exchange: its names, time zone and trading sessions (each through frmSessionEdit).
Friend Class frmEditExchange
    Inherits Form

    Private moTPMgr As CTradePeriodMgr
    Private moExchange As CExchange
    ''' <summary>
    ''' True when adding an exchange. It locks or unlocks the country and name boxes, and only then
    ''' does OK check for a duplicate.
    ''' </summary>
    Private mbNew As Boolean
    Private ReadOnly txtCountry As New TextBox With {.Left = 110, .Top = 10, .Width = 250}
    Private ReadOnly txtName As New TextBox With {.Left = 110, .Top = 36, .Width = 250}
    Private ReadOnly txtDescription As New TextBox With {.Left = 110, .Top = 62, .Width = 250}
    Private ReadOnly txtType As New TextBox With {.Left = 110, .Top = 88, .Width = 250}
    Private ReadOnly txtItems As New TextBox With {.Left = 110, .Top = 114, .Width = 250}
    ''' <summary>
    ''' The list index is used directly as the enuNSTimeZone value in Initialize and cmdOK_Click.
    ''' The items must therefore stay in enum order, added from enuTZFirst with no gaps.
    ''' </summary>
    Private ReadOnly cboTimeZone As New ComboBox With {.Left = 110, .Top = 140, .Width = 250, .DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly lstSessions As New ListBox With {.Left = 10, .Top = 170, .Width = 350, .Height = 110}
    Private WithEvents cmdAddSession As New Button With {.Text = "Add...", .Left = 370, .Top = 170}
    Private WithEvents cmdEditSession As New Button With {.Text = "Edit...", .Left = 370, .Top = 200}
    Private WithEvents cmdRemoveSession As New Button With {.Text = "Remove", .Left = 370, .Top = 230}
    Private WithEvents cmdOK As New Button With {.Text = "OK", .Left = 200, .Top = 290}
    Private ReadOnly cmdCancel As New Button With {.Text = "Cancel", .Left = 285, .Top = 290, .DialogResult = DialogResult.Cancel}

    Public Sub New()
        Text = "Exchange"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        ClientSize = New Size(455, 325)
        Dim asLabels() As String = {"Country", "Exchange", "Description", "Type", "Items traded", "Time zone"}
        For n As Integer = 0 To asLabels.Length - 1
            Controls.Add(New Label With {.Text = asLabels(n), .Left = 10, .Top = 13 + n * 26, .Width = 95})
        Next
        For nZone As enuNSTimeZone = enuNSTimeZone.enuTZFirst To enuNSTimeZone.enuTZLast
            ' Substring(5) drops the first five characters of each member name, the "enuTZ"
            ' prefix, so only the rest of the name is shown.
            cboTimeZone.Items.Add(nZone.ToString.Substring(5))
        Next
        Controls.AddRange(New Control() {txtCountry, txtName, txtDescription, txtType, txtItems, cboTimeZone, lstSessions, cmdAddSession, cmdEditSession, cmdRemoveSession, cmdOK, cmdCancel})
        AcceptButton = cmdOK : CancelButton = cmdCancel
    End Sub

    ' An empty exchange name adds a new exchange to the country given (or the default one).
    Public Sub Initialize(ByVal oTPMgr As CTradePeriodMgr, ByVal sCountry As String, ByVal sExchange As String)
        moTPMgr = oTPMgr
        moExchange = New CExchange
        ' OrElse skips Load for an empty name. A Load that fails also makes the exchange count as
        ' new, so the country and name become editable and the duplicate check applies.
        mbNew = sExchange = "" OrElse Not moExchange.Load(sCountry, sExchange)
        If mbNew Then
            moExchange.Country = If(sCountry = "", oTPMgr.DefaultCountry, sCountry)
            ' A new exchange gets the current count of ExchangesCountriesList as its index: with
            ' 12 entries listed, it gets 12.
            moExchange.IndexOfTradeSession = CShort(oTPMgr.ExchangesCountriesList.Count)
        End If
        txtCountry.Text = moExchange.Country
        txtName.Text = moExchange.Name
        ' Country and name are what the duplicate check in cmdOK_Click matches on, so they can be
        ' changed only for a new exchange.
        txtName.ReadOnly = Not mbNew : txtCountry.ReadOnly = Not mbNew
        txtDescription.Text = moExchange.Description
        txtType.Text = moExchange.ExchangeType
        txtItems.Text = moExchange.ItemsTraded
        cboTimeZone.SelectedIndex = moExchange.TimeZone
        ShowSessions()
    End Sub

    Public ReadOnly Property Exchange() As CExchange
        Get
            Return moExchange
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the list from scratch, so list row n always matches session n. The edit and remove
    ''' handlers pass the selected row straight on as a session index.
    ''' </summary>
    Private Sub ShowSessions()
        lstSessions.Items.Clear()
        For n As Integer = 0 To moExchange.SessionCount - 1
            ' Each row holds the session name, then the abbreviated start weekday and HH:mm time,
            ' a dash, and the end weekday and time.
            lstSessions.Items.Add(String.Format("{0}  {1} {2:HH:mm} - {3} {4:HH:mm}", moExchange.GetSessionName(n), WeekdayName(moExchange.GetSessionStartWDay(n), True),
                moExchange.GetSessionStartTime(n), WeekdayName(moExchange.GetSessionEndWDay(n), True), moExchange.GetSessionEndTime(n)))
        Next
    End Sub

    ''' <summary>
    ''' Called with -1 and bAdd True for a new session. frmSessionEdit is given moExchange itself,
    ''' and the list is rebuilt whatever result the dialog returns.
    ''' </summary>
    Private Sub EditSession(ByVal nSession As Integer, ByVal bAdd As Boolean)
        Using frm As New frmSessionEdit
            frm.Initialize(moExchange, nSession, bAdd)
            frm.ShowDialog(Me)
        End Using
        ShowSessions()
    End Sub

    Private Sub cmdAddSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdAddSession.Click
        EditSession(-1, True)
    End Sub

    Private Sub cmdEditSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdEditSession.Click
        If lstSessions.SelectedIndex >= 0 Then EditSession(lstSessions.SelectedIndex, False)
    End Sub

    Private Sub cmdRemoveSession_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdRemoveSession.Click
        ' With no row selected, nothing is removed.
        If lstSessions.SelectedIndex < 0 Then Exit Sub
        moExchange.RemoveSession(lstSessions.SelectedIndex)
        ' Rebuilds the rows so that list indices line up with session indices again after the
        ' removal.
        ShowSessions()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' Both are checked trimmed, so text made only of spaces counts as empty.
        If txtCountry.Text.Trim = "" OrElse txtName.Text.Trim = "" Then
            MsgBox("Please enter the country and the name of the exchange.", MsgBoxStyle.Exclamation, "Exchange")
            Exit Sub
        End If
        ' Only a new exchange is checked. Each list entry is compared without regard to case
        ' against "Country|Name", so "us|nyse" matches "US|NYSE".
        If mbNew AndAlso moTPMgr.ExchangesCountriesList.Exists(Function(s) String.Compare(s, txtCountry.Text.Trim & "|" & txtName.Text.Trim, True) = 0) Then
            MsgBox("This exchange exists already.", MsgBoxStyle.Exclamation, "Exchange")
            Exit Sub
        End If
        ' Country and name are stored trimmed, while description, type and items are stored
        ' exactly as typed.
        moExchange.Country = txtCountry.Text.Trim
        moExchange.Name = txtName.Text.Trim
        moExchange.Description = txtDescription.Text
        moExchange.ExchangeType = txtType.Text
        moExchange.ItemsTraded = txtItems.Text
        moExchange.TimeZone = CType(cboTimeZone.SelectedIndex, enuNSTimeZone)
        ' Save runs before DialogResult is set, so an exception from Save leaves the dialog open.
        moExchange.Save()
        DialogResult = DialogResult.OK
    End Sub

End Class
