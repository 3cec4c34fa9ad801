Option Explicit On

Imports DrasaDex

' Asks for a new data period: periodicity and compression and (when asked for) the number of bars. Only the
' time-based periods are offered (the program makes no chart style's bars); end-of-day data offers no intraday
' periods; a period already in the list handed to Initialize is refused.
Public Class frmDataPeriodsAdd
    Inherits frmBase

    ''' <summary>
    ''' The items are enuPeriodicity values, not strings; the Format handler supplies the names that
    ''' are shown.
    ''' </summary>
    Private ReadOnly cmbPeriodicity As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Left = 110, .Top = 12, .Width = 150}
    Private ReadOnly nudCompression As New NumericUpDown With {.Left = 110, .Top = 42, .Width = 80, .Minimum = 1, .Maximum = 9999, .Value = 1}
    Private ReadOnly nudBars As New NumericUpDown With {.Left = 110, .Top = 72, .Width = 80, .Minimum = 1, .Maximum = 1000000, .Value = 500}
    Private ReadOnly lblBars As New Label With {.Text = "Bars:", .Left = 12, .Top = 74, .AutoSize = True}
    Private WithEvents cmdOK As New Button With {.Text = "OK", .Left = 104, .Top = 110, .Width = 75}
    Private ReadOnly cmdCancel As New Button With {.Text = "Cancel", .Left = 185, .Top = 110, .Width = 75, .DialogResult = DialogResult.Cancel}
    ''' <summary>
    ''' These are the periods a new one may not duplicate. When it is Nothing, any period is
    ''' accepted.
    ''' </summary>
    Private maoExisting() As CPeriod

    Public Sub New()
        Text = "Add Data Period"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False : MinimizeBox = False
        StartPosition = FormStartPosition.CenterParent
        ClientSize = New Size(275, 145)
        Controls.Add(New Label With {.Text = "Periodicity:", .Left = 12, .Top = 15, .AutoSize = True})
        Controls.Add(New Label With {.Text = "Compression:", .Left = 12, .Top = 44, .AutoSize = True})
        Controls.AddRange(New Control() {cmbPeriodicity, nudCompression, lblBars, nudBars, cmdOK, cmdCancel})
        ' The list holds the enuPeriodicity values and shows their names
        cmbPeriodicity.FormattingEnabled = True
        ' Format runs for each item as it is displayed, so the shown names are whatever TL returns
        ' for each periodicity name.
        AddHandler cmbPeriodicity.Format, Sub(sender As Object, e As ListControlConvertEventArgs) e.Value = TL(CPeriod.PeriodicityName(CType(e.ListItem, enuPeriodicity)))
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Public Sub Initialize(ByVal bEODData As Boolean, ByVal bShowBars As Boolean, ByVal aoExistingPeriods() As CPeriod)
        maoExisting = aoExistingPeriods
        ' Hiding the bar count hides both the label and the box. GetPeriod still reads the box's
        ' value, which is 500 unless changed.
        lblBars.Visible = bShowBars : nudBars.Visible = bShowBars
        cmbPeriodicity.Items.Clear()
        ' Every enum value is tested. Values that are not time based are skipped, and so are
        ' intraday values when the data is end-of-day.
        For Each nPeriodicity As enuPeriodicity In [Enum].GetValues(GetType(enuPeriodicity))
            If Not CPeriod.IsTimeBased(nPeriodicity) Then Continue For
            If bEODData AndAlso CPeriod.IsIntradayPeriodicity(nPeriodicity) Then Continue For
            cmbPeriodicity.Items.Add(nPeriodicity)
        Next
        ' If daily is not among the items, no item is selected. SelectedPeriodicity then falls
        ' back to daily anyway.
        cmbPeriodicity.SelectedItem = enuPeriodicity.enuPeriodDaily
    End Sub

    Private Shared Function SelectedPeriodicity(ByVal cmb As ComboBox) As enuPeriodicity
        Return If(cmb.SelectedItem Is Nothing, enuPeriodicity.enuPeriodDaily, CType(cmb.SelectedItem, enuPeriodicity))
    End Function

    ' The chosen period, or Nothing when it is already listed.
    Private Function ChosenPeriod() As CPeriod
        Dim nPeriodicity As enuPeriodicity = SelectedPeriodicity(cmbPeriodicity)
        ' The period is built from periodicity and compression only; its base period and
        ' parameters are whatever this CPeriod constructor gives.
        Dim oPeriod As New CPeriod(nPeriodicity, CShort(nudCompression.Value))
        ' A duplicate must match on all five fields: periodicity, compression, base periodicity,
        ' base compression and parameters. Nothing entries in the list are skipped.
        If maoExisting IsNot Nothing AndAlso Array.Exists(maoExisting, Function(o) o IsNot Nothing AndAlso o.Periodicity = oPeriod.Periodicity AndAlso o.Compression = oPeriod.Compression AndAlso
            o.BasePeriodicity = oPeriod.BasePeriodicity AndAlso o.BaseCompression = oPeriod.BaseCompression AndAlso o.Parameters = oPeriod.Parameters) Then Return Nothing
        Return oPeriod
    End Function

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles cmdOK.Click
        ' On a duplicate the dialog stays open. DialogResult is set, closing the modal dialog,
        ' only for a period not yet listed.
        If ChosenPeriod() Is Nothing Then
            MsgBox(TL("This period is already in the list."), MsgBoxStyle.Exclamation, TL("Add Data Period"))
            Exit Sub
        End If
        DialogResult = DialogResult.OK
    End Sub

    ' Shows the dialog; on OK sets oPeriod to the chosen period and nBars to the bar count.
    Public Function GetPeriod(ByVal oPeriod As CPeriod, ByVal bEODData As Boolean, ByRef nBars As Integer, ByRef bSuccess As Boolean) As Boolean
        ' This fills the list on first use when Initialize was not called. The form is not shown
        ' yet, so nudBars.Visible reads False and the bar count is hidden; maoExisting is Nothing,
        ' so no period is refused.
        If cmbPeriodicity.Items.Count = 0 Then Initialize(bEODData, nudBars.Visible, maoExisting)
        bSuccess = ShowDialog() = DialogResult.OK
        If bSuccess Then
            ' ChosenPeriod runs again after the dialog closes. The controls still hold the
            ' accepted choice, so the result is the same period and not Nothing.
            Dim oChosen As CPeriod = ChosenPeriod()
            ' The caller's object is filled in place rather than replaced, so oPeriod must not be
            ' Nothing.
            oPeriod.Initialize(oChosen.Periodicity, oChosen.Compression, oChosen.BasePeriodicity, oChosen.BaseCompression, oChosen.Parameters)
            nBars = CInt(nudBars.Value)
            ' The bar count is stored on the period as MinRecs as well as returned through nBars.
            oPeriod.MinRecs = nBars
        End If
        Return bSuccess
    End Function

End Class
